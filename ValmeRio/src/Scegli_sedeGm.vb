' Builds a multi-sheet Excel report for one sede from a template, fills it from ADO queries
' covering the year up to the date typed in Datafine, then saves it under a name made from the
' sede and that date. A single click handler visits the sheets in a fixed order: the cover, the
' project list with its budget split, local and Italian bank accounts, bank and cash balances
' grouped by currency, account and administrative sede, fund transfers, currency entries, two
' staff lists, and one cash-flow sheet per open project. Each sheet is reached through FocusSheet
' and then written through MyXl.Application.Cells, so the sheet active at each moment decides
' where values land. The recordset rrcd1 is opened and closed once per query. Id_Progetto is
' borrowed for the per-project export and then put back.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Partial Friend Class Scegli_sedeGm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass and relies on state declared outside the method: i, sql,
    ''' cn, the recordsets rrcd1 and rrcd21, MyXl and xlSheet. rrcd1 is reused for every query, so
    ''' each Open is paired with a Close before the next sheet. ADO refuses to open a recordset that
    ''' is already open, so dropping a Close makes the next Open fail. Until the first On Error
    ''' statement further down, no handler is active in this method.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' ContoReport of the group being summed on the two SITUAZIONE MISSIONE sheets. A record
        ' with another value marks a group boundary.
        Dim StringaSheet As String
        ' Name of the current last worksheet. It is used first to place each new cash-flow sheet
        ' and then to find it.
        Dim UltimoSheet As String
        ' Sheet count taken before a sheet is added. After the Add it is also the index of the new
        ' sheet.
        Dim NumFoglioDati As Integer
        Dim NomeSheet As String
        Dim NomeFile As String
        ' First worksheet row of the current group, used as the lower bound of each =sum(E...)
        ' subtotal.
        Dim r1 As Double
        ' Currency id of the current group. A record with another IdValuta closes the group.
        Dim rr As Double
        ' Administrative sede of the current group on the cash sheet. It is both a boundary key
        ' and the id whose city is shown on the subtotal row.
        Dim NumeroSedeAmm As Double
        ' Copy of Id_Progetto taken before the per-project loop overwrites it. The guards below
        ' leave before anything changes it.
        Dim IdProgettoPrec As Object = Id_Progetto
        ' Without a sede nothing is exported, and no workbook is opened.
        If IsNothing.IsNt(F_sede) Then
            Exit Sub
        End If
        ' The end date must parse as a date. Every year-to-date query runs from the first day of
        ' its year up to it, and AnnoPrev, taken from it, feeds the rendiconto update, the
        ' fund-transfer export and the recoveries export.
        If Not IsDate(Datafine.Text) Then Exit Sub
        AnnoPrev = Year(CDate(Datafine.Text))
        If IsNothing.IsNt(Datafine.Text) Then Exit Sub
        ' The template is read from the temporary folder. The filled workbook is saved under a
        ' different name at the end through SalvaXls.
        NomeFile = NomeFolderTemp & "\GlobalManagement.xlsx"

        Call GetExcel(NomeFile)
        ' Excel stays visible while the sheets fill and is hidden again just before saving.
        MyXl.Application.Visible = True
        NomeSheet = "Cover"

        ' MyXl.Application.Cells addresses the active sheet, so the writes that follow land on
        ' whichever sheet FocusSheet leaves active.
        Call FocusSheet(NomeSheet)

        ' Selecting every cell and then styling Selection.Font sets the whole sheet to Times New
        ' Roman, and the second block adds size 8. This pair repeats for each sheet below and must
        ' come after the FocusSheet call, or it restyles the previous sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' D7 receives the sede as shown in the DCSede control, and D10 receives the end date
        ' exactly as typed.
        MyXl.Application.Cells(7, 4).Value = DCSede.Text
        MyXl.Application.Cells(10, 4).Value = Datafine.Text
        NomeSheet = "elenco progetti"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Selects only projects of this sede whose id is above 10000001 and that are not closed,
        ' counting a NULL chiuso as open, sorted by short title. The same query drives the
        ' per-project cash-flow sheets at the end, so both hold the same projects.
        rrcd1.Open("select * from progetti where idsede = " & F_sede & " and id > 10000001 and ( chiuso =0 or chiuso is null ) order by titolobreve", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Data starts on row 4. The column totals below also begin at row 4, so the two must move
        ' together.
        i = 3
        Dim CasoPrecedente As Double
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 2).Value = F_Finanziatore(rrcd1.Fields("IdFinanziatore").Value)
            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("titolobreve").Value
            MyXl.Application.Cells(i, 4).Value = Replace(rrcd1.Fields("Number").Value, "_", "")
            MyXl.Application.Cells(i, 5).Value = F_SedeIncasso(rrcd1.Fields("id").Value)
            MyXl.Application.Cells(i, 6).Value = rrcd1.Fields("iddatestart").Value
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("iddateend").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("IdDateProroga").Value
            MyXl.Application.Cells(i, 10).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(rrcd1.Fields("id").Value))

            'vado a caricare il budget
            rrcd21.Open("Select * from BudgetRiepilogo where idprogetto = " & rrcd1.Fields("id").Value, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Only the first BudgetRiepilogo row for the project is read. A report currency id
            ' above 1001 selects BudgetValuta, otherwise BudgetEuro. With no row, column K keeps
            ' its earlier content and the split below is computed from that.
            If Not rrcd21.EOF Then
                If F_ValutaReport(rrcd1.Fields("id").Value) > 1001 Then
                    MyXl.Application.Cells(i, 11).Value = rrcd21.Fields("BudgetValuta").Value
                Else
                    MyXl.Application.Cells(i, 11).Value = rrcd21.Fields("BudgetEuro").Value
                End If
            End If
            ' rrcd21 is closed on every pass so it can be reopened for the next project.
            rrcd21.Close()
            ' Splits the budget in K by percentage quotas, rounded to 2 decimals. L gets the
            ' remainder after the Ong, third-party and other quotas, M the third-party share, N
            ' the other share and O the Ong share. With K = 1000 and quotas Ong 10, Terzi 20,
            ' Altri 5, L = 10 × 65 = 650, M = 200, N = 50, O = 100, and the Q formula adds back to
            ' 1000.
            MyXl.Application.Cells(i, 12).Value = Math.Round((MyXl.Application.Cells(i, 11).Value / 100) * (100 - F_QuotaOng(rrcd1.Fields("id").Value) - F_QuotaTerzi(rrcd1.Fields("id").Value) - F_QuotaAltri(rrcd1.Fields("id").Value)), 2)
            MyXl.Application.Cells(i, 13).Value = Math.Round((MyXl.Application.Cells(i, 11).Value / 100) * (F_QuotaTerzi(rrcd1.Fields("id").Value)), 2)
            MyXl.Application.Cells(i, 14).Value = Math.Round((MyXl.Application.Cells(i, 11).Value / 100) * (F_QuotaAltri(rrcd1.Fields("id").Value)), 2)
            MyXl.Application.Cells(i, 15).Value = Math.Round((MyXl.Application.Cells(i, 11).Value / 100) * (F_QuotaOng(rrcd1.Fields("id").Value)), 2)
            ' Q receives a live formula rather than a value, so it follows any later change in L
            ' to O.
            ApriDbSede.Stringa = "=sum(L" & i & ":O" & i & ")"
            MyXl.Application.Cells(i, 17).Value = ApriDbSede.Stringa


            ' AggiornaRendiconto runs for AnnoPrev when the id differs from the previous record's
            ' id or when IsNt reports CasoPrecedente as empty. Consecutive records with the same
            ' id trigger it only once.
            If IsNothing.IsNt(CasoPrecedente) Or Not (CasoPrecedente = rrcd1.Fields("id").Value) Then
                'aggiorno le Partite doppie x inserire
                UpdatePrevisionali.AggiornaRendiconto(AnnoPrev, 0, rrcd1.Fields("id").Value)
                CasoPrecedente = rrcd1.Fields("id").Value
            End If

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Column totals go two rows below the last project, leaving one blank row. With projects
        ' on rows 4 to 9, row 11 receives =SUM(K4:K9) and the matching sums for L, M, N, O and Q;
        ' P gets no total. With no projects, i is still 3 and Excel reads the reversed range K4:K3
        ' as K3:K4.
        ApriDbSede.Stringa = "=SUM(K4:K" & i & ")"
        MyXl.Application.Cells(i + 2, 11).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(L4:L" & i & ")"
        MyXl.Application.Cells(i + 2, 12).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(M4:M" & i & ")"
        MyXl.Application.Cells(i + 2, 13).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(N4:N" & i & ")"
        MyXl.Application.Cells(i + 2, 14).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(O4:O" & i & ")"
        MyXl.Application.Cells(i + 2, 15).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(Q4:Q" & i & ")"
        MyXl.Application.Cells(i + 2, 17).Value = ApriDbSede.Stringa

        NomeSheet = "CONTI BANCARI IN LOCO"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Selects accounts under group C.IV.1.2 in mastro 3 that are linked to this sede and to a
        ' project above 10000001. The WHERE tests banchesedi columns, so accounts without a
        ' banchesedi row drop out even though the join is a LEFT JOIN.
        sql = "select banchesedi.*,conti.* from conti "
        sql = sql + vbCrLf & " left join banchesedi  on conti.idconto = banchesedi.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " (Conti.idgruppi like 'C.IV.1.2' and idmastro = 3)"
        sql = sql + vbCrLf & " and (banchesedi.idsede=  " & F_sede & " )"
        sql = sql + vbCrLf & " and (banchesedi.idprogetto > 10000001)"


        ' Keys ending in .0 are excluded, because the % wildcard matches any prefix.
        ' ApriDbSede.Stringa serves only as a holder for building the pattern.
        ApriDbSede.Stringa = ".0"
        sql = sql + vbCrLf & " and not (IdChiave Like '%" & ApriDbSede.Stringa & "')"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Project-linked accounts fill from row 4. Columns A to E and G to K are written, and F is
        ' left as it is.
        i = 3
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value
            MyXl.Application.Cells(i, 2).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)


            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 5).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("Abi").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Cab").Value
            MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("Cin").Value
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("IBAN").Value
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("Swift").Value

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Returns to the same sheet for its second list. The formatting pass is repeated, but the
        ' values already written stay.
        NomeSheet = "CONTI BANCARI IN LOCO"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        sql = "select banchesedi.*,conti.* from conti "
        sql = sql + vbCrLf & " left join banchesedi  on conti.idconto = banchesedi.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " (Conti.idgruppi like 'C.IV.1.2' and idmastro = 3)"
        sql = sql + vbCrLf & " and (banchesedi.idsede=  " & F_sede & " )"
        ' Takes the complement of the first list: accounts whose idprogetto is not above 10000001.
        ' A NULL idprogetto leaves both tests unknown in SQL, so such accounts appear in neither
        ' list.
        sql = sql + vbCrLf & " and not (banchesedi.idprogetto > 10000001)"

        ApriDbSede.Stringa = ".0"
        sql = sql + vbCrLf & " and not (IdChiave Like '%" & ApriDbSede.Stringa & "')"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The second list always starts at row 21, whatever the length of the first list. This
        ' leaves rows 4 to 20, 17 rows, for the project-linked accounts.
        i = 20
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value
            MyXl.Application.Cells(i, 2).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)



            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 5).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("Abi").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Cab").Value
            MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("Cin").Value
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("IBAN").Value
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("Swift").Value

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Uses the same two-part layout as the local sheet, but for group C.IV.1.1: project
        ' accounts from row 4 and the rest from row 21.
        NomeSheet = "CONTI BANCARI IN ITALIA"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        sql = "select banchesedi.*,conti.* from conti "
        sql = sql + vbCrLf & " left join banchesedi  on conti.idconto = banchesedi.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " (Conti.idgruppi like 'C.IV.1.1' and idmastro = 3)"
        sql = sql + vbCrLf & " and (banchesedi.idsede=  " & F_sede & " )"
        sql = sql + vbCrLf & " and (banchesedi.idprogetto > 10000001)"


        ApriDbSede.Stringa = ".0"
        sql = sql + vbCrLf & " and not (IdChiave Like '%" & ApriDbSede.Stringa & "')"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Project-linked Italian accounts, written to the same columns as on the local sheet.
        i = 3
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value
            MyXl.Application.Cells(i, 2).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)
            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 5).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("Abi").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Cab").Value
            MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("Cin").Value
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("IBAN").Value
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("Swift").Value

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        NomeSheet = "CONTI BANCARI IN ITALIA"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        sql = "select banchesedi.*,conti.* from conti "
        sql = sql + vbCrLf & " left join banchesedi  on conti.idconto = banchesedi.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " (Conti.idgruppi like 'C.IV.1.1' and idmastro = 3)"
        sql = sql + vbCrLf & " and (banchesedi.idsede=  " & F_sede & " )"
        ' The complement again. Accounts with a NULL idprogetto are left out here as well.
        sql = sql + vbCrLf & " and not (banchesedi.idprogetto > 10000001)"

        ApriDbSede.Stringa = ".0"
        sql = sql + vbCrLf & " and not (IdChiave Like '%" & ApriDbSede.Stringa & "')"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The second Italian list also starts at row 21.
        i = 20
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value
            MyXl.Application.Cells(i, 2).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)

            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 5).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("Abi").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Cab").Value
            MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("Cin").Value
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("IBAN").Value
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("Swift").Value

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        NomeSheet = "SITUAZIONE MISSIONE Banche"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Computes the year-to-date balance per account, project, currency and administrative
        ' sede. Euro is the sum of euro deposits minus euro withdrawals, and Valuta is the same in
        ' the original currency. The pattern C.IV.1.% takes in both local and Italian accounts of
        ' this sede.
        sql = "select "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " idprogettorendiconto,"
        sql = sql + vbCrLf & " ccorrente,"
        sql = sql + vbCrLf & " nomeconto,"
        sql = sql + vbCrLf & " P.idValuta,"
        sql = sql + vbCrLf & " P.idsedeamm,"
        sql = sql + vbCrLf & " sum (eurodepositi-europrelievi) as Euro,"
        sql = sql + vbCrLf & " sum (importodepositi-importoprelievi) as Valuta"
        sql = sql + vbCrLf & " from conti C "
        sql = sql + vbCrLf & " left join banchesedi B on b.idconto = c.idconto "
        sql = sql + vbCrLf & " left join partitadoppia P  on P.idconto = C.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " (c.idgruppi like 'C.IV.1.%' and idmastro = 3)"
        sql = sql + vbCrLf & " and (b.idsede=  " & F_sede & " )"

        ' The pattern still holds .0 from the last bank-account query. Anything that changes
        ' ApriDbSede.Stringa between that query and this one changes this filter.
        sql = sql + vbCrLf & " and not (IdChiave Like '%" & ApriDbSede.Stringa & "')"
        sql = sql + vbCrLf & " and datatransazione between  "
        ' The range runs from the first day of the end date's year to the end date. Each date goes
        ' through StringaData before being spliced into the text.
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))
        ' Rows come sorted by ContoReport, currency, administrative sede and project. The loop
        ' below relies on this order, because it only compares each record with the previous
        ' group's keys.
        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " idprogettorendiconto,"
        sql = sql + vbCrLf & " ccorrente,"
        sql = sql + vbCrLf & " nomeconto,"
        sql = sql + vbCrLf & " P.idValuta,"
        sql = sql + vbCrLf & " P.idsedeamm"
        sql = sql + vbCrLf & " order by "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " P.idValuta,"
        sql = sql + vbCrLf & " P.idsedeamm,"
        sql = sql + vbCrLf & " idprogettorendiconto"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Group subtotals are written into the last data row of each group, with a blank row
        ' between groups. Worked case: after a boundary leaves i = 7 and r1 = 7, data goes to rows
        ' 8, 9 and 10. When the next record brings another currency or account, i is 10, so F10
        ' gets =sum(E7:E10) and H10 gets =(F10-G10). Then i steps to 11, which stays blank, r1
        ' becomes 11 and the record goes to row 12.
        i = 2
        StringaSheet = ""
        r1 = 0
        rr = 0
        Do While Not rrcd1.EOF
            ' A currency change closes the group. This branch also resets StringaSheet to the
            ' current account, so the account test below cannot fire for the same record, and at
            ' most one boundary is written per record.
            If Not (rr = rrcd1.Fields("IdValuta").Value) Then
                If Not IsNothing.IsNt(StringaSheet) Then
                    ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
                    MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
                    ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
                    MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
                End If
                rr = rrcd1.Fields("IdValuta").Value
                StringaSheet = rrcd1.Fields("ContoReport").Value
                i = i + 1
                r1 = i
            End If

            ' An account change within the same currency closes the group in the same way.
            If Not (StringaSheet = rrcd1.Fields("ContoReport").Value) Then
                If Not IsNothing.IsNt(StringaSheet) Then
                    ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
                    MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
                    ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
                    MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa

                End If
                rr = rrcd1.Fields("IdValuta").Value
                StringaSheet = rrcd1.Fields("ContoReport").Value
                i = i + 1
                r1 = i
            End If
            i = i + 1

            ' A joins ContoReport and account name. E takes the Euro sum when IdValuta is 1001 and
            ' the Valuta sum otherwise. H is F minus G for the row, and J is the city of the
            ' administrative sede.
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value & " " & rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 3).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 4).Value = F_TitoloProgetto(rrcd1.Fields("idprogettorendiconto").Value)
            If rrcd1.Fields("IdValuta").Value = 1001 Then
                MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("Euro").Value
            Else
                MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("Valuta").Value
            End If

            ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
            MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(i, 10).Value = CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("idsedeamm").Value)
            rrcd1.MoveNext()

        Loop
        ' The last group is closed on its last data row, with no extra row added.
        If Not IsNothing.IsNt(StringaSheet) Then
            ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
            MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
            ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
            MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa

        End If
        rrcd1.Close()

        NomeSheet = "SITUAZIONE MISSIONE Casse"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Applies the same per-account sums to cash, over groups C.IV.2.2 and C.IV.3.2. Entries
        ' are picked by their own idsedecompetenza rather than by the sede in banchesedi, and the
        ' inner join keeps only accounts that have entries.
        sql = "select "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " idprogettorendiconto,"
        sql = sql + vbCrLf & " ccorrente,"
        sql = sql + vbCrLf & " nomeconto,"
        sql = sql + vbCrLf & " P.idValuta,"
        sql = sql + vbCrLf & " P.idsedeamm,"
        sql = sql + vbCrLf & " sum (eurodepositi-europrelievi) as Euro,"
        sql = sql + vbCrLf & " sum (importodepositi-importoprelievi) as Valuta"
        sql = sql + vbCrLf & " from conti C "
        sql = sql + vbCrLf & " left join banchesedi B on b.idconto = c.idconto "
        sql = sql + vbCrLf & " inner join partitadoppia P  on P.idconto = C.idconto "
        sql = sql + vbCrLf & " where  "
        sql = sql + vbCrLf & " ((c.idgruppi like 'C.IV.2.2' or c.idgruppi like 'C.IV.3.2') and idmastro = 3)"
        sql = sql + vbCrLf & " and (p.idsedecompetenza=  " & F_sede & " )"
        sql = sql + vbCrLf & " and datatransazione between  "
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))
        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " idprogettorendiconto,"
        sql = sql + vbCrLf & " ccorrente,"
        sql = sql + vbCrLf & " nomeconto,"
        sql = sql + vbCrLf & " P.idsedeamm,"
        sql = sql + vbCrLf & " P.idValuta"
        ' Sorted by account, administrative sede and then currency. This differs from the bank
        ' sheet, and the boundary checks in the loop follow it.
        sql = sql + vbCrLf & " order by "
        sql = sql + vbCrLf & " c.ContoReport,"
        sql = sql + vbCrLf & " P.idsedeamm,"
        sql = sql + vbCrLf & " P.idValuta"

        ' From here on, apart from the sheet rename in the cash-flow loop, any runtime error
        ' jumps to ripeti. The handler shows the message and resumes at the statement after the
        ' one that failed, so the export goes on with that step missing.
        On Error GoTo ripeti

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Groups here sit next to each other with no blank row, because r1 becomes i + 1, the next
        ' data row. Worked case: with a group on rows 6 to 8, a record with another administrative
        ' sede finds i = 8. F8 gets =sum(E6:E8), H8 gets =(F8-G8), L8 gets the previous sede's
        ' city and A8:N8 gets borders. Then r1 becomes 9 and the record goes to row 9.
        i = 2
        StringaSheet = ""
        r1 = 0
        rr = 0
        NumeroSedeAmm = 0
        Do While Not rrcd1.EOF
            ' Three boundary keys are checked in turn: currency, administrative sede and account.
            ' Each branch reloads all three keys from the record, so once one fires, the later
            ' tests match and stay silent.
            If Not (rr = rrcd1.Fields("IdValuta").Value) Then
                If Not IsNothing.IsNt(rr) Then
                    ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
                    MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
                    ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
                    MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
                    MyXl.Application.Cells(i, 12).Value = CaricaValore("elencosedi", "città", "idsede", NumeroSedeAmm)
                    ' Selecting A:N of the row and setting borders through Selection frames the
                    ' subtotal row. Activate on N only moves the active cell inside that
                    ' selection.
                    xlSheet.Range("A" & i & ":" & "N" & i).Select()

                    xlSheet.Range("N" & i).Activate()
                    MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                End If
                rr = rrcd1.Fields("IdValuta").Value
                NumeroSedeAmm = rrcd1.Fields("idsedeamm").Value
                StringaSheet = rrcd1.Fields("ContoReport").Value
                r1 = i + 1
            End If
            If Not (NumeroSedeAmm = rrcd1.Fields("idsedeamm").Value) Then
                If Not IsNothing.IsNt(NumeroSedeAmm) Then
                    ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
                    MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
                    ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
                    MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
                    MyXl.Application.Cells(i, 12).Value = CaricaValore("elencosedi", "città", "idsede", NumeroSedeAmm)
                    xlSheet.Range("A" & i & ":" & "N" & i).Select()

                    xlSheet.Range("N" & i).Activate()
                    MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                End If
                rr = rrcd1.Fields("IdValuta").Value
                StringaSheet = rrcd1.Fields("ContoReport").Value
                NumeroSedeAmm = rrcd1.Fields("idsedeamm").Value
                r1 = i + 1
            End If


            If Not (StringaSheet = rrcd1.Fields("ContoReport").Value) Then
                If Not IsNothing.IsNt(StringaSheet) Then
                    ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
                    MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
                    ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
                    MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
                    MyXl.Application.Cells(i, 12).Value = CaricaValore("elencosedi", "città", "idsede", NumeroSedeAmm)
                    xlSheet.Range("A" & i & ":" & "N" & i).Select()

                    xlSheet.Range("N" & i).Activate()
                    MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

                End If
                rr = rrcd1.Fields("IdValuta").Value
                StringaSheet = rrcd1.Fields("ContoReport").Value
                NumeroSedeAmm = rrcd1.Fields("idsedeamm").Value
                r1 = i + 1
            End If

            ' Each data row gets its own borders and the city of its administrative sede in L. A
            ' later subtotal on the same row rewrites L with that same city.
            i = i + 1

            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("ContoReport").Value & " " & rrcd1.Fields("nomeconto").Value
            MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("CCorrente").Value
            MyXl.Application.Cells(i, 3).Value = CaricaValore("valute", "Descrizione", "id", rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(i, 4).Value = F_TitoloProgetto(rrcd1.Fields("idprogettorendiconto").Value)
            If rrcd1.Fields("IdValuta").Value = 1001 Then
                MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("Euro").Value
            Else
                MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("Valuta").Value
            End If

            ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
            MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(i, 12).Value = CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("idsedeamm").Value)
            xlSheet.Range("A" & i & ":" & "N" & i).Select()

            xlSheet.Range("N" & i).Activate()
            MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            rrcd1.MoveNext()

        Loop
        ' Unlike the bank sheet, the final subtotal goes on a new row after the last record. If
        ' the last group covers rows 9 to 11, row 12 gets =sum(E9:E12), with no E value of its
        ' own, and the city of the last administrative sede.
        If Not IsNothing.IsNt(StringaSheet) Then
            i = i + 1
            ApriDbSede.Stringa = "=sum(E" & r1 & ":E" & i & ")"
            MyXl.Application.Cells(i, 6).Value = ApriDbSede.Stringa
            ApriDbSede.Stringa = "=(F" & i & "-G" & i & ")"
            MyXl.Application.Cells(i, 8).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(i, 12).Value = CaricaValore("elencosedi", "città", "idsede", NumeroSedeAmm)
            xlSheet.Range("A" & i & ":" & "N" & i).Select()

            xlSheet.Range("N" & i).Activate()
            MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        End If
        rrcd1.Close()


        NomeSheet = "Transfers"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Both exports take the sede and a year. ExpIntroiti gets the year of the end date with 0
        ' as its third argument, and ExpInvioFondi gets AnnoPrev, which holds that same year.
        ExpIntroiti(F_sede, Year(Datafine.Text), 0)

        ' Id_Progetto is not set earlier in this method. It holds the value it had before the
        ' click, which is restored at the end of each click.
        ExpInvioFondi(F_sede, AnnoPrev, Id_Progetto)

        ' The formatting below applies to whichever sheet is active once ExpInvioFondi returns,
        ' since no FocusSheet call comes before it.
        MyXl.Application.Visible = True

        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        NomeSheet = "FONDI PRG"

        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Selects entries on the F_ContoInvii account and, when set, the F_ContoInviiTraloco and
        ' F_ContoTransfersDaLoco accounts. They are limited to this sede as competence sede,
        ' administrative sede 1 and the year to date, then totalled by project, currency,
        ' description and date.
        sql = "select "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " datatransazione,"
        sql = sql + vbCrLf & " partitadoppia.description,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " sum(Importodepositi-Importoprelievi) as incassi, "
        sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as incassiEuro "
        sql = sql + vbCrLf & " from partitadoppia inner join progetti on progetti.id=partitadoppia.idprogettorendiconto"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " partitadoppia.idconto = " & F_ContoInvii()
        If Not IsNothing.IsNt(F_ContoInviiTraloco()) Then
            sql = sql + vbCrLf & " or partitadoppia.idconto = " & F_ContoInviiTraloco()
        End If

        If Not IsNothing.IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql + vbCrLf & " or partitadoppia.idconto = " & F_ContoTransfersDaLoco()
        End If
        sql = sql + vbCrLf & " )"
        sql = sql + vbCrLf & " and (idsedecompetenza=  " & F_sede & ")"
        sql = sql + vbCrLf & " and (idsedeamm= 1)"
        sql = sql + vbCrLf & " and datatransazione between  "
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))
        ' A whole transaction is left out when any entry with the same NumeroTransazione and
        ' idsede is on one of the two closing accounts, not only the entry on that account.
        sql = sql + vbCrLf & " and (NOT EXISTS"
        sql = sql + vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql + vbCrLf & "  WHERE"
        sql = sql + vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql + vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql + vbCrLf & " and ("
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf & " or"
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf & " )))  "

        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " partitadoppia.description,"
        sql = sql + vbCrLf & " datatransazione"
        ' Groups whose euro total is zero are dropped. This also keeps the rate division below
        ' from meeting a zero euro sum.
        sql = sql + vbCrLf & " having not sum(eurodepositi-europrelievi) =0 "

        sql = sql + vbCrLf & " order by "
        sql = sql + vbCrLf & " Titolobreve, "
        sql = sql + vbCrLf & " datatransazione"


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Rows start at 5, in columns F to K: date, project with description, local total,
        ' currency name, rate and euro total.
        i = 4

        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 6).Value = rrcd1.Fields("DataTransazione").Value
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("titolobreve").Value & " " & rrcd1.Fields("Description").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Incassi").Value
            MyXl.Application.Cells(i, 9).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            If Not IsNothing.IsNt(rrcd1.Fields("Incassieuro").Value) Then
                ' The rate is local over euro, rounded to 6 decimals. 1200 in local currency
                ' against 1000 euro gives 1.2.
                MyXl.Application.Cells(i, 10).Value = Math.Round(rrcd1.Fields("Incassi").Value / rrcd1.Fields("Incassieuro").Value, 6)
            End If
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("Incassieuro").Value
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()


        NomeSheet = "FONDI PRG"
        Call FocusSheet(NomeSheet)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        sql = "select "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " datatransazione,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " sum(Importodepositi-Importoprelievi) as incassi, "
        sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as incassiEuro "
        sql = sql + vbCrLf & " from partitadoppia inner join progetti on progetti.id=partitadoppia.idprogettorendiconto"
        ' Selects entries on the F_ContoInviiDaloco account only, with no administrative-sede
        ' filter and no HAVING clause. The same closing-account exclusion applies.
        sql = sql + vbCrLf & " where partitadoppia.idconto = " & F_ContoInviiDaloco()

        sql = sql + vbCrLf & " and (idsedecompetenza=  " & F_sede & ")"
        sql = sql + vbCrLf & " and datatransazione between  "
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))
        sql = sql + vbCrLf & " and (NOT EXISTS"
        sql = sql + vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql + vbCrLf & "  WHERE"
        sql = sql + vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql + vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql + vbCrLf & " and ("
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf & " or"
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf & " )))  "

        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " datatransazione"
        sql = sql + vbCrLf & " order by "
        sql = sql + vbCrLf & " Titolobreve, "
        sql = sql + vbCrLf & " datatransazione"


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Writes columns R to W from row 5, in the order date, project, euro, currency, rate and
        ' local amount. This puts euro before the local figure, the reverse of the block above.
        i = 4

        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 18).Value = rrcd1.Fields("DataTransazione").Value
            MyXl.Application.Cells(i, 19).Value = rrcd1.Fields("titolobreve").Value
            MyXl.Application.Cells(i, 20).Value = rrcd1.Fields("Incassieuro").Value

            MyXl.Application.Cells(i, 21).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            If Not IsNothing.IsNt(rrcd1.Fields("Incassieuro").Value) Then
                MyXl.Application.Cells(i, 22).Value = Math.Round(rrcd1.Fields("Incassi").Value / rrcd1.Fields("Incassieuro").Value, 6)
            End If
            MyXl.Application.Cells(i, 23).Value = rrcd1.Fields("Incassi").Value
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()


        NomeSheet = "FONDI PRG"
        Call FocusSheet(NomeSheet)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        sql = "select "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " datatransazione,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " sum(Importodepositi-Importoprelievi) as incassi, "
        sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as incassiEuro "
        sql = sql + vbCrLf & " from partitadoppia inner join progetti on progetti.id=partitadoppia.idprogettorendiconto"
        ' When F_ContoInviiTraloco is empty, the test becomes idconto = NULL, which no row
        ' satisfies in SQL. The query then returns nothing, and only the heading in M4 is written.
        sql = sql + vbCrLf & " where partitadoppia.idconto = " & IIf(IsNothing.IsNt(F_ContoInviiTraloco()), "NULL", F_ContoInviiTraloco())

        sql = sql + vbCrLf & " and (idsedecompetenza=  " & F_sede & ")"
        sql = sql + vbCrLf & " and datatransazione between  "
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))
        sql = sql + vbCrLf & " and (NOT EXISTS"
        sql = sql + vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql + vbCrLf & "  WHERE"
        sql = sql + vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
        sql = sql + vbCrLf & " and B.idsede = partitadoppia.idsede"
        sql = sql + vbCrLf & " and ("
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf & " or"
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf & " )))  "

        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " Titolobreve, idprogettorendiconto,"
        sql = sql + vbCrLf & " idValuta,"
        sql = sql + vbCrLf & " datatransazione"
        sql = sql + vbCrLf & " order by "
        sql = sql + vbCrLf & " Titolobreve, "
        sql = sql + vbCrLf & " datatransazione"


        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        i = 4
        MyXl.Application.Cells(i, 13).Value = "Invio Fondi tra loco"
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 30).Value = rrcd1.Fields("DataTransazione").Value
            MyXl.Application.Cells(i, 31).Value = rrcd1.Fields("titolobreve").Value
            MyXl.Application.Cells(i, 32).Value = rrcd1.Fields("Incassieuro").Value

            MyXl.Application.Cells(i, 33).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            ' Rate and local amount go to AH and AI only when the project's report currency id is
            ' 1001. For other projects only date, project, euro and currency, in AD to AG, are
            ' written.
            If F_ValutaReport(rrcd1.Fields("idprogettorendiconto").Value) = 1001 Then
                If Not IsNothing.IsNt(rrcd1.Fields("Incassieuro").Value) Then
                    MyXl.Application.Cells(i, 34).Value = Math.Round(rrcd1.Fields("Incassi").Value / rrcd1.Fields("Incassieuro").Value, 6)
                End If
                MyXl.Application.Cells(i, 35).Value = rrcd1.Fields("Incassi").Value
            Else

            End If


            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        NomeSheet = "FONDI PRG"
        Call FocusSheet(NomeSheet)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Selects individual accounting entries rather than totals, joined to account, currency,
        ' project and the city of the competence sede. The text is complete before
        ' ValuteDisponibili is focused, and the query runs only once that sheet is active.
        sql = "SELECT P.IDTransazione,"
        sql = sql + vbCrLf & " P.DataReport,"
        sql = sql + vbCrLf & " P.NumeroTransazione,"
        sql = sql + vbCrLf & " C.contoreport,"
        sql = sql + vbCrLf & " P.Description,"
        sql = sql + vbCrLf & " P.Ref_Nr,"
        sql = sql + vbCrLf & " P.IdValuta,"
        sql = sql + vbCrLf & " V.Descrizione,"
        sql = sql + vbCrLf & " P.ImportoDepositi,"
        sql = sql + vbCrLf & " P.ImportoPrelievi,"
        sql = sql + vbCrLf & " P.EuroDepositi,"
        sql = sql + vbCrLf & " P.EuroPrelievi,"
        sql = sql + vbCrLf & " P.IdProgettorendiconto,"
        sql = sql + vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql + vbCrLf & " (P.spunta) as Spunta,"
        sql = sql + vbCrLf & " P.IdSede,"
        sql = sql + vbCrLf & " E.Città, "
        sql = sql + vbCrLf & " P.DataTransazione"
        sql = sql + vbCrLf & " FROM PartitaDoppia AS P"
        sql = sql + vbCrLf & " LEFT JOIN Conti AS C ON P.Idconto = C.Idconto"
        sql = sql + vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql + vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql = sql + vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSedecompetenza = E.IdSede"

        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & "   ("
        ' F_AvereIntroitiDonor opens the account list. When it is set and differs from
        ' Id_ContoIntroiti, F_DareIntroitiDonor and F_AvereIntroitiLocoDonor join it when set.
        If Not Id_ContoIntroiti() = F_AvereIntroitiDonor() And Not IsNothing.IsNt(F_AvereIntroitiDonor()) Then
            sql = sql + vbCrLf & "  p.idconto = " & F_AvereIntroitiDonor()

            If Not IsNothing.IsNt(F_DareIntroitiDonor()) Then
                sql = sql + vbCrLf & " or  p.idconto = " & F_DareIntroitiDonor()
            End If
            If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql + vbCrLf & " or  p.idconto = " & F_AvereIntroitiLocoDonor()
            End If
        Else
            sql = sql + vbCrLf & "  p.idconto = " & F_AvereIntroitiDonor()

        End If

        ' These accounts are always added with OR. F_DareIntroitiDonor may already be in the list
        ' from the branch above, and a repeated test does not change the rows returned.
        sql = sql + vbCrLf & " or p.idconto = " & F_ContoTransfers()
        sql = sql + vbCrLf & " or p.idconto = " & F_ContoInvii()
        If Not IsNothing.IsNt(F_DareIntroitiDonor()) Then
            sql = sql + vbCrLf & " or  p.idconto = " & F_DareIntroitiDonor()
        End If

        If Not IsNothing.IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql + vbCrLf & " or  p.idconto = " & F_ContoTransfersDaLoco()
        End If

        If Not IsNothing.IsNt(F_ContoInviiDaloco()) Then
            sql = sql + vbCrLf & " or  p.idconto = " & F_ContoInviiDaloco()
        End If
        If Not IsNothing.IsNt(F_ContoInviiTraloco()) Then
            sql = sql + vbCrLf & " or  p.idconto = " & F_ContoInviiTraloco()
        End If
        sql = sql + vbCrLf & ")"
        sql = sql + vbCrLf & " and p.datatransazione between  "
        sql = sql & StringaData(DateSerial(Year(Datafine.Text), 1, 1))
        sql = sql + vbCrLf & " AND " & StringaData(CDate(Datafine.Text))

        ' A non-empty Id_Progetto narrows this sheet to a single project. As for ExpInvioFondi, it
        ' holds the value from before the click.
        If Not IsNothing.IsNt(Id_Progetto) Then
            sql = sql + vbCrLf & " and  "
            sql = sql + vbCrLf & " p.idprogettorendiconto = " & Id_Progetto
        End If
        If Not IsNothing.IsNt(F_sede) Then
            sql = sql + vbCrLf & " and  "
            sql = sql + vbCrLf & " p.idsedecompetenza = " & F_sede
        End If

        ' Applies the same rule as the transfer queries: a transaction touching either closing
        ' account is dropped as a whole.
        sql = sql + vbCrLf & " and (NOT EXISTS"
        sql = sql + vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql + vbCrLf & "  WHERE"
        sql = sql + vbCrLf & " (B.numerotransazione = P.numerotransazione"
        sql = sql + vbCrLf & " and B.idsede = P.idsede)"
        sql = sql + vbCrLf & " and ("
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf & " or"
        sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbCrLf & "))) "
        ' Orders entries by report date, then account, euro deposit and transaction number.
        sql = sql + vbCrLf & " ORDER BY DataReport,contoreport, eurodepositi, NumeroTransazione"

        NomeSheet = "ValuteDisponibili"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' J3 gets the heading for the account column filled below.
        MyXl.Application.Cells(3, 10).Value = "Conto"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        i = 3

        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Select()
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("Progetto").Value
            MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("Description").Value
            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("descrizione").Value
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("DataTransazione").Value
            MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("importodepositi").Value
            MyXl.Application.Cells(i, 6).Value = rrcd1.Fields("importoprelievi").Value
            MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("eurodepositi").Value
            MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("europrelievi").Value
            ApriDbSede.Stringa = "=(E" & i & "+F" & i & ")/(G" & i & "+H" & i & ")"
            ApriDbSede.Stringa = "=IF(G" & i & "+H" & i & ">0;(E" & i & "+F" & i & ")/(G" & i & "+H" & i & ");0)"
            MyXl.Application.Cells(i, 9).Value = ApriDbSede.Stringa
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("ContoReport").Value
            ' Each entry row is framed across A to N, the same as on the cash sheet.
            xlSheet.Range("A" & i & ":" & "N" & i).Select()

            xlSheet.Range("N" & i).Activate()
            MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            rrcd1.MoveNext()

        Loop

        ' Calculate makes the new rate formulas evaluate before the next sheet is filled.
        MyXl.Application.Calculate()
        rrcd1.Close()

        NomeSheet = "PL"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Selects staff records for the end date's year whose contact type is 7, ordered by name.
        ' The PE sheet below takes every other type with the same layout moved one column left.
        sql = "select A.*,C.nomesocietà,C.badge from Personale A inner join contatti C on c.idcontatto=a.idcontatto"
        sql = sql + vbCrLf & " where idtipocontatto =7 "
        sql = sql + vbCrLf & " and A.anno = " & Year(Datafine.Text)
        sql = sql + vbCrLf & " order by C.nomesocietà"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' Rows start at 7. On this sheet column A is only selected, not written.
        i = 6
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Select()
            MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("Badge").Value
            MyXl.Application.Cells(i, 3).Value = rrcd1.Fields("nomesocietà").Value
            MyXl.Application.Cells(i, 4).Value = CaricaValore("funzione", "descrizionefunzione", "idfunzione", rrcd1.Fields("IdFunzione").Value)
            MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("DataStart").Value
            MyXl.Application.Cells(i, 6).Value = rrcd1.Fields("DataFine").Value
            If Not IsNothing.IsNt(rrcd1.Fields("DataProrogata").Value) Then
                MyXl.Application.Cells(i, 7).Value = rrcd1.Fields("DataProrogata").Value
            End If

            MyXl.Application.Cells(i, 8).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            ' The rate defaults to 1 when Tasso is empty, so the divisions in L and M return the
            ' amounts unchanged instead of dividing by an empty cell.
            MyXl.Application.Cells(i, 9).Value = 1
            If Not IsNothing.IsNt(rrcd1.Fields("Tasso").Value) Then
                MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("Tasso").Value
            End If

            ' J gets the net amount only for contribution type 1, while K always gets it. L and M
            ' divide each by the rate in I, so a net 2400 at rate 1.2 shows 2000.
            If rrcd1.Fields("IdTipoContributo").Value = 1 Then
                MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("ImportoNetto").Value
            End If
            MyXl.Application.Cells(i, 11).Value = rrcd1.Fields("ImportoNetto").Value
            ApriDbSede.Stringa = "=J" & i & "/I" & i & ""
            MyXl.Application.Cells(i, 12).Value = ApriDbSede.Stringa
            ApriDbSede.Stringa = "=K" & i & "/I" & i
            MyXl.Application.Cells(i, 13).Value = ApriDbSede.Stringa

            MyXl.Application.Cells(i, 14).Value = CaricaValore("progetti", "titolobreve", "id", rrcd1.Fields("idprogetto").Value)
            xlSheet.Range("A" & i & ":" & "N" & i).Select()

            xlSheet.Range("N" & i).Activate()
            MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            rrcd1.MoveNext()

        Loop

        ' Recalculates the division formulas of the whole list before the recordset is closed.
        MyXl.Application.Calculate()
        rrcd1.Close()


        NomeSheet = "PE"
        Call FocusSheet(NomeSheet)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        sql = "select A.*,C.nomesocietà,C.badge from Personale A inner join contatti C on c.idcontatto=a.idcontatto"
        ' A NULL idtipocontatto fails both this test and the one for the PL sheet, so such records
        ' appear on neither sheet.
        sql = sql + vbCrLf & " where not idtipocontatto =7 "
        sql = sql + vbCrLf & " and A.anno = " & Year(Datafine.Text)
        sql = sql + vbCrLf & " order by C.nomesocietà"

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        i = 6
        ' The heading text goes in M6, just above the first data row. Column M of each data row
        ' then takes the project title.
        MyXl.Application.Cells(i, 13).Value = "Fondi dispobili per i progetti"
        Do While Not rrcd1.EOF
            i = i + 1
            MyXl.Application.Cells(i, 1).Select()
            MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("Badge").Value
            MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("nomesocietà").Value
            MyXl.Application.Cells(i, 3).Value = CaricaValore("funzione", "descrizionefunzione", "idfunzione", rrcd1.Fields("IdFunzione").Value)
            MyXl.Application.Cells(i, 4).Value = rrcd1.Fields("DataStart").Value
            MyXl.Application.Cells(i, 5).Value = rrcd1.Fields("DataFine").Value
            If Not IsNothing.IsNt(rrcd1.Fields("DataProrogata").Value) Then
                MyXl.Application.Cells(i, 6).Value = rrcd1.Fields("DataProrogata").Value
            End If

            MyXl.Application.Cells(i, 7).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            ' The rate defaults to 1 here too, and Tasso replaces it when present.
            MyXl.Application.Cells(i, 8).Value = 1
            If Not IsNothing.IsNt(rrcd1.Fields("Tasso").Value) Then
                MyXl.Application.Cells(i, 8).Value = rrcd1.Fields("Tasso").Value
            End If

            If rrcd1.Fields("IdTipoContributo").Value = 1 Then
                MyXl.Application.Cells(i, 9).Value = rrcd1.Fields("ImportoNetto").Value
            End If
            MyXl.Application.Cells(i, 10).Value = rrcd1.Fields("ImportoNetto").Value
            ApriDbSede.Stringa = "=I" & i & "/H" & i & ""
            MyXl.Application.Cells(i, 11).Value = ApriDbSede.Stringa
            ApriDbSede.Stringa = "=J" & i & "/H" & i
            MyXl.Application.Cells(i, 12).Value = ApriDbSede.Stringa

            MyXl.Application.Cells(i, 13).Value = CaricaValore("progetti", "titolobreve", "id", rrcd1.Fields("idprogetto").Value)
            xlSheet.Range("A" & i & ":" & "N" & i).Select()

            xlSheet.Range("N" & i).Activate()
            MyXl.Application.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            rrcd1.MoveNext()

        Loop

        MyXl.Application.Calculate()
        rrcd1.Close()

        ' The summary export runs before the loop, and each project sheet below is a copy of the
        ' PrevisionaleRiepProgettiCash sheet as it stands at that point.
        Call PerExcel_Previsionali.EsportaRiepPrevisionaleProgettiSede(True)
        ' Uses the same project filter and order as the elenco progetti sheet, so each project
        ' listed there gets one cash-flow sheet.
        rrcd1.Open("select * from progetti where idsede = " & F_sede & " and id > 10000001 and ( chiuso =0 or chiuso is null ) order by titolobreve", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Do While Not rrcd1.EOF
            NomeSheet = "PrevisionaleRiepProgettiCash"
            Call FocusSheet(NomeSheet)
            MyXl.Application.Cells(1, 1).Select()
            NumFoglioDati = MyXl.Application.Sheets.Count

            ' Failures here go to the ripeti handler, which shows the message and goes on.
            On Error GoTo ripeti
            With MyXl.Application.ActiveWorkbook
                wksSheetByIndex = MyXl.Application.Worksheets(NumFoglioDati)
                wksSheetByName = MyXl.Application.Worksheets(NumFoglioDati)
                ' UltimoSheet holds the name of the current last sheet. Focusing it makes it
                ' active, so Worksheets.Add, given no Before or After, inserts the new sheet in
                ' front of it.
                UltimoSheet = MyXl.Application.Worksheets(MyXl.Application.Sheets.Count).Name
            End With
            ApriDbSede.Stringa = UltimoSheet
            Call FocusSheet(ApriDbSede.Stringa)
            With MyXl.Application.ActiveWindow
                NumFoglioDati = MyXl.Application.Sheets.Count
                .ScrollWorkbookTabs(, MyXl.Application.Sheets.Count)
                ' With N sheets counted first, the new sheet takes position N and the former last
                ' sheet moves to N + 1, so Worksheets(NumFoglioDati) now names the new sheet. This
                ' holds while the workbook has only worksheets, since Sheets also counts chart
                ' sheets.
                wksNewSheet = MyXl.Application.Worksheets.Add(, , 1)
                UltimoSheet = MyXl.Application.Worksheets(NumFoglioDati).Name
            End With

            ApriDbSede.Stringa = CaricaValore("Progetti", "Titolobreve", "id", rrcd1.Fields("id").Value)

            ' Builds a name of at most 31 characters, the Excel limit for sheet names. Titles
            ' under 26 characters get C-Flow, so a 25-character title reaches exactly 31. Titles
            ' of 27 to 30 get a prefix of 4 down to 1 characters that also brings them to 31. A
            ' title of 26, or of more than 30, gets only C, and the Mid below cuts anything past
            ' 31.
            If Len(ApriDbSede.Stringa) < 26 Then
                ApriDbSede.Stringa = "C-Flow" & ApriDbSede.Stringa
            ElseIf Len(ApriDbSede.Stringa) = 30 Then
                ApriDbSede.Stringa = "C" & ApriDbSede.Stringa
            ElseIf Len(ApriDbSede.Stringa) = 29 Then
                ApriDbSede.Stringa = "CF" & ApriDbSede.Stringa
            ElseIf Len(ApriDbSede.Stringa) = 28 Then
                ApriDbSede.Stringa = "CF_" & ApriDbSede.Stringa
            ElseIf Len(ApriDbSede.Stringa) = 27 Then
                ApriDbSede.Stringa = "C-F_" & ApriDbSede.Stringa
            Else
                ApriDbSede.Stringa = "C" & ApriDbSede.Stringa
            End If

            ApriDbSede.Stringa = Controlla_stringa_spazio(ApriDbSede.Stringa)
            ' Excel rejects ":" and the characters \ / ? * [ ] in sheet names, so they are removed.
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ":", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "\", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "/", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "?", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "*", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "[", "")
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, "]", "")
            ' Rename errors are ignored here, for instance when another sheet already has the
            ' name. In that case the new sheet keeps the name Excel gave it.
            On Error Resume Next
            Call FocusSheet(UltimoSheet)
            MyXl.ActiveSheet.Name = Mid(ApriDbSede.Stringa, 1, 31)
            On Error GoTo ripeti
            ' The stored name is cut the same way as the rename, so FocusSheet looks for the name
            ' actually given.
            ApriDbSede.Stringa = Mid(ApriDbSede.Stringa, 1, 31)
            Call FocusSheet(ApriDbSede.Stringa)

            NomeSheet = "PrevisionaleRiepProgettiCash"

            ' Every cell of the template sheet is copied. The copy is then pasted on the new sheet
            ' twice onto the all-cells selection: first formats only through PasteSpecial, then
            ' the full content with Paste.
            Call FocusSheet(NomeSheet)
            MyXl.Application.Cells.Select()

            MyXl.Application.Selection.Copy()
            Call FocusSheet(ApriDbSede.Stringa)
            MyXl.Application.Cells.Select()
            MyXl.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            MyXl.Application.ActiveSheet.Paste()
            MyXl.Application.ActiveWindow.Zoom = 75

            ' Id_Progetto holds the project being exported. Its earlier value is restored after
            ' the recoveries export.
            Id_Progetto = rrcd1.Fields("id").Value
            ' The export receives the trimmed sheet name that FocusSheet has just activated.
            Call PerExcel_Previsionali.EsportaPrevisionaleProgettoGM(ApriDbSede.Stringa, True)

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Exports recoveries for AnnoPrev and this sede, with 0 as the second argument.
        Call ExpRecuperi(AnnoPrev, 0, F_sede)
        Id_Progetto = IdProgettoPrec
        MyXl.Application.Calculate()
        MyXl.Application.Calculate()
        MyXl.Application.Visible = False

        ' Each slash in the end-date text becomes an underscore, since a slash cannot appear in a
        ' Windows file name. The sede name goes in as displayed.
        NomeFile = "GlobalManagement_" & DCSede.Text & "_" & Replace(Datafine.Text, "/", "_")

        Call SalvaXls(NomeFile)
        ' Exit Sub keeps a normal finish from falling into the handler.
        Exit Sub
' This point is reached only after an On Error GoTo ripeti has run. An error raised earlier in the
' method goes to the caller instead.
ripeti:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
