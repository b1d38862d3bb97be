' Builds a work table of small residual balances for a closing date, totals the ticked rows, lets
' the user pick an account in a combo box and exports the grid to Excel. DGACaricaChiusure drops
' and rebuilds the table named by NomeTabellaArr from partitadoppia, and DGACalcolaTotali then
' reads that table back, so the table must be built before totals mean anything. All methods share
' the form-level sql string and the open connection cn. They also share the filter values C_Sede,
' C_Progetto, C_valuta and C_ContoF, and the chosen account CP_Conto. The Delete key in the
' account combo runs rebuild, totals and grid resize in that order.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms


Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel

Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Shows the euro sum of the work table in DGAsaldoProgetti with two decimals, using the rows
    ''' that pass the filter explained below.
    ''' </summary>
    Private Sub DGACalcolaTotali()
        ' With no matching rows SUM returns NULL, so assigning it to a Double fails; the error is
        ' skipped, Val1 stays 0 and the label shows 0.00.
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"
        sql = sql & vbCrLf & " from " & NomeTabellaArr
        ' Only ticked rows with a nonzero currency amount count towards the euro total.
        sql = sql & " Where  NOT " & NomeTabellaArr & ".Curr  =0 "
        sql = sql & " AND " & NomeTabellaArr & ".Sel = 1 "

        ' Resets the label first so a failed or empty query never leaves a stale total on screen.
        DGAsaldoProgetti.Text = FormatNumber(0, 2)

        With rs
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Dim Val1 As Double
                Val1 = rs.Fields("saldo").Value
                DGAsaldoProgetti.Text = FormatNumber(Val1, 2)
            End If

            .Close()

        End With

        rs = Nothing
        ' Restores the normal pointer, which DGACaricaChiusure switches to AppStarting during a
        ' rebuild.
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Rebuilds the work table: one row per account, contact, badge, project, seat and currency
    ''' group whose yearly net amount is a small nonzero residual, then fills in its period
    ''' balances.
    ''' </summary>
    Private Sub DGACaricaChiusure()

        ' DataFine feeds both CDate and StringaData below; with no valid date the table is left as it
        ' is.
        If IsNt(DataFine.Text) OrElse Not IsDate(DataFine.Text) Then Exit Sub

        '*************************************************************************
        ' *************   Pulizia Tabella  ************************ 
        '**************************************************************************
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The rebuild destroys the current table, so the user must confirm; answering No leaves
        ' everything as it was.
        If MsgBox(S_Ricalcolo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Errors are ignored up to the insert, so dropping a table that does not exist yet is
        ' harmless.
        On Error Resume Next

        sql = "drop TABLE [" & NomeTabellaArr & "] "
        EseguiSqlComm((sql))

        sql = "Create TABLE [" & NomeTabellaArr & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Id int NOT NULL IDENTITY (1, 1)"

        sql = sql & vbCrLf & " , idgruppo Int NULL"
        sql = sql & vbCrLf & " , IDConto Int NULL"
        sql = sql & vbCrLf & " , IDContatto Int NULL"
        sql = sql & vbCrLf & " , Badge Nvarchar(25) NULL"
        sql = sql & vbCrLf & " , idprogettorendiconto Int NULL"
        sql = sql & vbCrLf & " , IdSedeCompetenza INT Null"
        sql = sql & vbCrLf & " , IdSedeAmm Int NULL"
        sql = sql & vbCrLf & " , IdValuta Int NULL"
        sql = sql & vbCrLf & " , Curr Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Euro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Saldo Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , SaldoBadge Decimal (18,2) NULL "
        ' Sel defaults to 0, but the insert below writes 1 into every row, so all rows start
        ' ticked and count in DGACalcolaTotali.
        sql = sql & vbCrLf & " , Sel Bit Not NULL default '0'"
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm((sql))
        sql = " INSERT INTO " & NomeTabellaArr & "("
        sql = sql & vbCrLf & "    idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"

        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , Euro"
        sql = sql & vbCrLf & " , Saldo"
        sql = sql & vbCrLf & " , SaldoBadge"

        sql = sql & vbCrLf & " , Sel"
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"

        ' Curr is the net amount in the account currency and Euro the net amount in euro for each
        ' group.
        sql = sql & vbCrLf & " , Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
        sql = sql & vbCrLf & " , Sum(EuroDepositi - EuroPrelievi) AS Euro"
        sql = sql & vbCrLf & " , 0 as saldo "
        sql = sql & vbCrLf & " , 0 as saldoBadge "
        sql = sql & vbCrLf & " ,1"

        sql = sql & vbCrLf & " FROM  partitadoppia"
        ' Only postings on accounts whose master (IdMastro) is 2 or 3 are read.
        sql = sql & vbCrLf & " Where exists(select IdMastro from conti where conti.idconto = partitadoppia.idconto and conti.idMastro between 2 and 3)"
        ' Only the calendar year of DataFine is checked, not the day, so every posting in that
        ' year counts toward Curr and Euro.
        sql = sql & vbCrLf & " AND (  Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and  idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_valuta) Then
            sql = sql & vbCrLf & " and  idValuta = " & C_valuta
        End If

        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        sql = sql & vbCrLf & " GROUP BY idgruppo, IDConto, IDContatto, Badge, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta"
        ' AND binds tighter than OR, so a group qualifies if either sum lies in -1..1 without
        ' being 0. Example: Curr 0.50 and Euro 12.00 qualifies; Curr 5.00 and Euro 0.00 does not;
        ' Curr 0 and Euro -0.30 qualifies.
        sql = sql & vbCrLf & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) BETWEEN - 1 And 1) And (Not (SUM(ImportoDepositi - ImportoPrelievi) = 0)) "
        sql = sql & vbCrLf & " Or              (SUM(EuroDepositi - EuroPrelievi) BETWEEN - 1 And 1) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "

        ' From here each failing statement shows its message, is saved by SalvaInTxtComando and
        ' then skipped, so later steps still run.
        On Error GoTo ErrSql

        cn.Execute(sql)

        ' Rows with no badge and contact 0 get the euro balance of their account, seat,
        ' administrative seat and currency, from Id_DataEsercizio up to DataFine.
        sql = " UPDATE " & NomeTabellaArr & " SET Saldo ="
        sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArr & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArr & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArr & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArr & ".IdValuta) "
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_valuta) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idValuta = " & C_valuta
        End If

        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (" & NomeTabellaArr & ".idConto=" & C_ContoF & " )"
        sql = sql & vbCrLf & "      )  "

        sql = sql & vbCrLf & "     WHERE  (Badge Is Null) and (IdContatto =0)"

        cn.Execute(sql)

        ' Rows with a contact get the same balance, narrowed to that contact as well.
        sql = " UPDATE " & NomeTabellaArr & " SET Saldo ="
        sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArr & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArr & ".IDContatto)"
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArr & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArr & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArr & ".IdValuta) "

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_valuta) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idValuta = " & C_valuta
        End If

        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (" & NomeTabellaArr & ".idConto=" & C_ContoF & " )"

        sql = sql & vbCrLf & "      )  "

        ' A row whose IdContatto is NULL matches neither this update nor the one above, so its
        ' Saldo stays NULL until the zero-fill below.
        sql = sql & vbCrLf & "     WHERE  (IdContatto > 0)"


        cn.Execute(sql)

        ' se c´è il badge

        sql = " UPDATE " & NomeTabellaArr & " SET SaldoBadge ="
        ' Rows with a badge get a separate balance narrowed to that badge, kept in SaldoBadge.
        sql = sql & vbCrLf & "  (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE     (DataTransazione Between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(DataFine.Text) & ") "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArr & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArr & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArr & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArr & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArr & ".Badge)"
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_valuta) Then
            sql = sql & vbCrLf & " and " & NomeTabellaArr & ".idValuta = " & C_valuta
        End If

        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (" & NomeTabellaArr & ".idConto=" & C_ContoF & " )"
        sql = sql & vbCrLf & "      )  "

        sql = sql & vbCrLf & "     WHERE NOT  (Badge Is Null)"

        cn.Execute(sql)

        ' ' ' aggiustoodasi
        sql = " UPDATE " & NomeTabellaArr & " SET Saldo = 0 where  saldo IS NULL"

        ' NULLs are turned into 0 because a comparison such as saldo = 0 is never true for NULL,
        ' and the next step relies on those comparisons.
        cn.Execute(sql)

        sql = " UPDATE " & NomeTabellaArr & " SET SaldoBadge = 0 where  SaldoBadge IS NULL"

        cn.Execute(sql)

        ' The badge balance replaces an empty general balance only. Example: Saldo 0 and
        ' SaldoBadge 3.20 gives Saldo 3.20; Saldo 1.50 stays 1.50.
        sql = " UPDATE " & NomeTabellaArr & " SET Saldo = saldoBadge where (saldo =0 ) and not (SaldoBadge =0 )"


        cn.Execute(sql)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Scrivo solo i saldi e tolgo i conti al zero 


        sql = "delete from " & NomeTabellaArr
        ' Removes any row whose currency and euro amounts both read zero in the two-decimal
        ' columns.
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (Curr =0)"
        sql = sql & vbCrLf & " and  (Euro =0)"
        EseguiSqlComm((sql))

        ' Refreshes the grid layout once the table content is final.
        DGARidimensiona()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

' Resume Next returns to the statement after the failing one, so the rebuild goes on with the next
' step.
ErrSql:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume Next
    End Sub
    
    ''' <summary>
    ''' Stores the chosen account id in CP_Conto, shows its display text and moves on to the
    ''' description field.
    ''' </summary>
    Private Sub DGADCBItem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGADCBItem.SelectionChangeCommitted
        If DGADCBItem.SelectedValue Is Nothing Then Exit Sub
        CP_Conto = DGADCBItem.SelectedValue
        DGADCBItem.Text = DGADCBItem.GetItemText(DGADCBItem.SelectedItem)
        DGADescrizione.Focus()
    End Sub
    
	''' <summary>
	''' On entry the combo shows the stored account's name looked up in conti, or stays blank when
	''' no account is set.
	''' </summary>
	Private Sub DGADCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGADCBItem.Enter
		If Not IsNt(CP_Conto) Then
			DGADCBItem.Text = CaricaValore("conti", "NomeConto", "idconto", CP_Conto)
		Else
			DGADCBItem.Text = ""
		End If
		' Selects the whole text so that typing replaces it.
		DGADCBItem.Select(0, Len(DGADCBItem.Text))
	End Sub
	
    Private Sub DGADCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DGADCBItem.KeyPress
        ' Enter (13) and Tab (9) are swallowed; focus moves on only once an account has been
        ' chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(CP_Conto) Then DGADescrizione.Focus()
        End If
    End Sub
Private Sub DGADCBItem_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGADCBItem.KeyUp
        ' Shift as a Boolean is -1 when pressed, so e.Shift * 8 is 0 only when Shift is up; plain
        ' Delete clears the account and reruns rebuild, totals and resize.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And (e.Shift * 8) = 0 Then
            CP_Conto = 0
            DGACaricaChiusure()
            DGACalcolaTotali()
            DGARidimensiona()
        End If
        ' F9 (KeyValue 120) lists only the accounts whose code or name contains the typed text.
        If e.KeyValue = 120 Then
            If Not IsNt(DGADCBItem.Text) Then
                ' Apostrophes are doubled so the typed text stays inside the SQL string literal.
                Dim testoFiltro As String = Replace(DGADCBItem.Text, "'", "''")
                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where idprogetto = 10000001 and idmastro = 4 "
                sql = sql & vbCrLf & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' or Idgruppi like 'B.14%') "
                ' Codes ending in a dot followed only by zeros are left out. Example: D.7.00 is
                ' excluded, while D.7.10 and D.7.01 are kept.
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"

                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " ContoReport like '%" & testoFiltro & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & testoFiltro & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"


                CaricaCB(DGADCBItem, sql, "nomeconto", "IdConto")
                DGADCBItem.Text = ""
            End If
        End If
        ' F8 (KeyValue 119) lists every account under the same rules, ordered by name rather than
        ' by code; the text is cleared afterwards.
        If e.KeyValue = 119 Then
            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql & vbCrLf & " FROM        conti AS P "
            sql = sql & vbCrLf & " where idprogetto = 10000001 and idmastro = 4 "
            sql = sql & vbCrLf & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' or Idgruppi like 'B.14%') "
            sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
            sql = sql & vbCrLf & " ORDER BY NomeConto"
            CaricaCB(DGADCBItem, sql, "nomeconto", "IdConto")
            DGADCBItem.Text = ""
        Else

        End If

    End Sub
  
    ''' <summary>
    ''' Copies the whole grid into the ExpForm sheet of the workbook in the temp folder and saves it
    ''' under a title built from the filters.
    ''' </summary>
    Private Sub DGACommand8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand8.Click
        If DGADataGrid1 Is Nothing Then Exit Sub
        ' esporta in Excel

        Dim stitle As String
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DGADataGrid1.SelectAll()
        ' The grid is moved through the clipboard, which overwrites whatever the clipboard held
        ' before.
        Clipboard.SetDataObject(DGADataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        ' A fixed row height is set first, then rows and columns are autofitted to the pasted
        ' content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Deletes the first pasted column and shifts the remaining columns left.
        MyXl.Selection.Delete(Shift:=XlDirection.xlToLeft)
        stitle = "Arrotondamenti"
        ' Project and seat are appended only when set. Example: project P1 and no seat gives
        ' Arrotondamenti_P1.
        If Not IsNt(DcProgettoL.Text) Then stitle = stitle & "_" & DcProgettoL.Text
        If Not IsNt(DCSede.Text) Then stitle = stitle & "_" & DCSede.Text

        SalvaXls(stitle)

    End Sub

    


End Class
