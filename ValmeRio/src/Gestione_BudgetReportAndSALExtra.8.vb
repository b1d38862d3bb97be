' Drives a project's budget and MEP exports to Excel and shows its exchange-rate summary in
' DataGrid2. Each export button validates the interim, the period dates and the column choice. It
' then sets NomeContabilità to partitadoppiaextra, opens one of two templates chosen by
' V_vellalor, fills the template through a shared export routine and saves the workbook.
' EstraiTassi reads whichever table NomeContabilità names when it runs, so it depends on that
' shared field. The buttons, the MEP export and EstraiTassi all share Id_Progetto, MyXl and the
' cs/cn connections.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets DataGrid2_KeyUp attach to this grid through its Handles clause.
    ''' </summary>
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Gives one row per currency with the minimum, maximum and average exchange rate of the
    ''' project, and keeps the SQL in StringaExportDataGrid2. For example, USD rates 1.10, 1.20 and
    ''' 0 drop the 0, giving Min 1.10, Max 1.20 and Media 1.15.
    ''' </summary>
    Private Sub EstraiTassi()
        If IsNt(Id_Progetto) = True Then Exit Sub
        AggiornaDataFattura(Id_Progetto)
        sql = "SELECT     "
        sql = sql & vbCrLf & "  valute.Descrizione, "
        sql = sql & vbCrLf & "  MIN(" & NomeContabilità & ".TassoCambio) AS Min, "
        sql = sql & vbCrLf & "  MAX(" & NomeContabilità & ".TassoCambio) AS Max,"
        sql = sql & vbCrLf & "  AVG(" & NomeContabilità & ".TassoCambio) As Media"
        sql = sql & vbCrLf & "  FROM        " & NomeContabilità & " "
        ' With the left join, rows whose IdValuta matches no currency still count, grouped
        ' together under a null description.
        sql = sql & vbCrLf & "  left JOIN valute ON " & NomeContabilità & ".IdValuta = valute.Id"
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idprogettorendiconto =" & Id_Progetto
        sql = sql & vbCrLf & "  And not (TassoCambio is Null or TassoCambio =0)"
        ' The date filter applies only when both boxes hold valid dates; otherwise every date of
        ' the project is aggregated. BETWEEN includes both ends.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If IsDate(DataInizio.Text) = True And IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and " & NomeContabilità & ".DataReport between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
            End If
        End If

        sql = sql & vbCrLf & "  GROUP BY valute.Descrizione"


        Apri_Cs()

        Dim Tabella_A As DataTable = New DataTable()

        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        Tabella_A.Clear()
        ' Load reads the reader to the end, so the data is already in Tabella_A when Cs_close runs
        ' after binding.
        Tabella_A.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim RrTabella_A As BindingSource = New BindingSource(Tabella_A, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = RrTabella_A
        If (DataGrid2.DataSource IsNot Nothing) Then
            For Each column As DataGridViewColumn In DataGrid2.Columns()
                ' Wrapping each header cell gives every column an auto-filter header in place of
                ' the plain one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        ' The grid stays editable while it is bound and styled, and is left read-only for the
        ' user.
        DataGrid2.ReadOnly = True

        ' Resume Next lets the width and format steps go on even when the grid has fewer columns
        ' than expected.
        On Error Resume Next
        DataGrid2.Columns(0).Width = 40

        For i = 1 To DataGrid2.Columns.Count() - 1
            DataGrid2.Columns(i).Width = 65
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The rate columns right-align with four decimals, so 1.23456 shows as 1.2346.
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next i
        Exit Sub
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 snaps every existing row back to the 19-pixel height EstraiTassi uses, and keeps new
        ' rows at it; other keys do nothing.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.KeyData \ &H10000
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub
 
    ''' <summary>
    ''' Builds the MEP workbook: it refreshes the forecast data, fills one plan sheet per forecast
    ''' year, writes lookup lists on the Filtri sheet and saves the file as MEP_ plus the project's
    ''' short title.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If IsNt(Id_Progetto) = True Then Exit Sub
        ControllaInterim()
        Dim N As Integer
        Dim IdSede As Integer
        Dim riga As Integer
        Dim RiCn As ADODB.Recordset
        Dim righe As Integer

        ' CDate below needs a valid date in both boxes, so without one the export stops here.
        If Not IsDate(DataInizio.Text) Or Not IsDate(DataFine.Text) Then Exit Sub
        ' The start and end years are stored in the shared fields Anno and AnnoF.
        Anno = Year(CDate(DataInizio.Text))
        AnnoF = Year(CDate(DataFine.Text))

        IdSede = CaricaValore("progetti", "IdSede", "id", Id_Progetto)
        ' The forecast repair and the spent update run before the template is opened or any sheet
        ' is filled.
        Ripara_PrevisionaleRapido(Id_Progetto, False)
        Update_SpesoPrevSC(Id_Progetto, IdSede)

        'apro lo standard xls 
        If V_vellalor = False Then
            GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
        Else
            GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
        End If

        CaricaMepTemp(Id_Progetto, 0, DataInizio.Text, DataFine.Text)

        FoglioNr = 1

        RiCn = New ADODB.Recordset
        ' The query returns each forecast year once, newest first. MoveLast then MoveFirst makes
        ' RecordCount reliable on this keyset cursor.
        RiCn.Open("SELECT ANNO FROM PrevisionaleAnno  where idproposta = " & Id_Progetto & " GROUP BY ANNO ORDER BY ANNO DESC", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RiCn.EOF = False Then
            RiCn.MoveLast()
            righe = RiCn.RecordCount
            RiCn.MoveFirst()
            ' A single year is written straight into PianFin. With several years, each one gets
            ' its own renamed copy of PianFin.
            If righe = 1 Then
                AnnoPrev = RiCn.Fields("anno").Value
                MyXl.Application.Sheets("PianFin").Select()
                ExportPrevLocal(AnnoPrev)
            Else
                i = 1

				While Not RiCn.EOF
					AnnoPrev = RiCn.Fields("anno").Value

					MyXl.Application.Sheets("PianFin").Select()
					' The copy goes after sheet 9 + FoglioNr - 1, so it sits at index 9 +
					' FoglioNr, the index renamed next. With FoglioNr at 1, that is sheet 10, and
					' each new copy pushes earlier copies right.
					MyXl.Application.Sheets("PianFin").Copy(After:=MyXl.Application.Sheets(9 + FoglioNr - 1))
					MyXl.Application.Sheets(9).Select()
					Stringa = "PianFin " & AnnoPrev
					MyXl.Application.Sheets(9 + FoglioNr).Name = Stringa
					FocusSheet(Stringa)

					ExportPrevLocal(AnnoPrev)

					RiCn.MoveNext()
				End While


			End If
		End If
		' An empty year set skips both branches, leaving PianFin untouched, and goes straight to
		' closing the recordset.
		RiCn.Close()
		FocusSheet("Filtri")
		MyXl.Application.Cells.Select()
		xlSheet.Range("A1").Activate()
		riga = riga + 1
		N = 0
		Dim RsArea As ADODB.Recordset

		' RsArea and rrcd1 are the same object, so CopyFromRecordset(rrcd1) copies the recordset
		' just opened through RsArea. Closing and reopening it reuses that object for the next
		' list.
		RsArea = rrcd1
		RsArea.Open("select descrizione from valute order by descrizione", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		righe = 8
		N = 43
		Stringa = "H8"

		MyXl.Application.Range(Stringa).Activate()
		' Currency names fill column H downward from row 8.
		xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
		RsArea.Close()
		RsArea = Nothing
		RsArea = rrcd1

		RsArea.Open("select città from elencosedi order by città", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		righe = 8
		N = 42
		Stringa = Lettera(N)
		Stringa = "G8"
		MyXl.Application.Range(Stringa).Activate()
		' City names fill column G downward from row 8.
		xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
		RsArea.Close()
		RsArea = Nothing
		RsArea = rrcd1
		RsArea.Open("select Contoreport,Nomeconto from Conti where idprogetto = 10000001 and not contoreport like '%.0' and idmastro=4 and idgruppi like 'B.%' order by Contoreport", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		righe = 8
		N = 44
		Stringa = Lettera(N)
		Stringa = "I8"
		MyXl.Application.Range(Stringa).Activate()
		xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
		RsArea.Close()
		RsArea = Nothing

		righe = 8

		MyXl.Application.Cells(6, 7).Select()
		MyXl.Application.Visible = False

		' The short title passes through Controlla_stringa before it becomes the file name.
		NomeFile = "MEP_" & Controlla_stringa(CaricaValore("progetti", "Titolobreve", "id", Id_Progetto))
		SalvaXls(NomeFile)

	End Sub

    ''' <summary>
    ''' Budget export: the data goes through ExpWip and then EsportaStTemplate, and the file is
    ''' saved as Budget plus the short title.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty interim exits without a message. A missing date, project or column choice shows
        ' S_NonCompleto and puts focus back on the interim box.
        If IsNt(DCInterim.Text) = True Then Exit Sub

        If IsNt(DCInterim.Text) Then
            DCInterim.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(Id_Progetto) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub
        End If

        If IsNt(Colonne.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub

        End If
        ControllaInterim()

        ' This assignment also decides which table EstraiTassi reads the next time it runs.
        NomeContabilità = "partitadoppiaextra"

        If IsNt(DataFine.Text) Then Exit Sub
        If IsNt(DataInizio.Text) Then Exit Sub

        If Not IsDate(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio.Text) Then Exit Sub

        If IsNt(Id_Progetto) Then Exit Sub
        Nome_tabella = NomeTabellaBudget

        ' The revision defaults to 0, is shown in Revisions and is read back from that box, so
        ' both always agree.
        If IsNt(N_revisione) = True Then N_revisione = 0
        Revisions.Text = N_revisione
        N_revisione = Revisions.Text

        ' Of the three buttons, only this one rebuilds the report-date view before exporting.
        CreaViewDateReport(Id_Progetto)

        If V_vellalor = False Then
            GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
        Else
            GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
        End If

        ' ExpWip gets the reporting period in both date pairs, while EsportaStTemplate takes
        ' DataAvvio and DataClose as its first pair.
        ExpWip(Colonne.Text, DataInizio.Text, DataFine.Text, DataInizio.Text, DataFine.Text, Colonne.Text, N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
        Cursor.Current = Cursors.Default

        EsportaStTemplate(Colonne.Text, DataAvvio.Text, DataClose.Text, DataInizio.Text, DataFine.Text, Colonne.Text, N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
        MyXl.Application.Visible = False

        ' Unlike the MEP export, this file name uses the short title without Controlla_stringa.
        NomeFile = "Budget" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        Salva()

    End Sub

    ''' <summary>
    ''' List export: the data goes through EsportaStTemplateExp with the reporting period in both
    ''' date pairs. The checks and the revision handling match Button1, but no report-date view is
    ''' built.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsNt(DCInterim.Text) = True Then Exit Sub

        If IsNt(DCInterim.Text) Then
            DCInterim.Focus()
            Exit Sub
        End If


        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(Id_Progetto) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub
        End If
        If IsNt(Colonne.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub
        End If
        ControllaInterim()
        NomeContabilità = "partitadoppiaextra"

        If IsNt(DataFine.Text) Then Exit Sub
        If IsNt(DataInizio.Text) Then Exit Sub

        If Not IsDate(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio.Text) Then Exit Sub

        If IsNt(Id_Progetto) Then Exit Sub


        Nome_tabella = NomeTabellaBudget

        If IsNt(N_revisione) = True Then N_revisione = 0
        Revisions.Text = N_revisione
        N_revisione = Revisions.Text

        If V_vellalor = False Then
            GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
        Else
            GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
        End If

        EsportaStTemplateExp(Colonne.Text, DataInizio.Text, DataFine.Text, DataInizio.Text, DataFine.Text, Colonne.Text, N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)

        ' The file name starts with the shared Nome and numero values before the fixed
        ' ReportBudget_ListExp_ part.
        NomeFile = Nome & numero & "ReportBudget_ListExp_" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        Salva()
    End Sub
    ''' <summary>
    ''' Journal export: the data goes through Exp_StdPD, and the file is saved as
    ''' ReportBudget_Journal_ plus the short title. The checks match Button1.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If IsNt(DCInterim.Text) = True Then Exit Sub

        If IsNt(DCInterim.Text) Then
            DCInterim.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(Id_Progetto) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub
        End If
        If IsNt(Colonne.Text) = True Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DCInterim.Focus()
            Exit Sub
        End If
        ControllaInterim()
        NomeContabilità = "partitadoppiaextra"

        If IsNt(DataFine.Text) Then Exit Sub
        If IsNt(DataInizio.Text) Then Exit Sub

        If Not IsDate(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio.Text) Then Exit Sub

        If IsNt(Id_Progetto) Then Exit Sub


        Nome_tabella = NomeTabellaBudget

        If IsNt(N_revisione) = True Then N_revisione = 0
        Revisions.Text = N_revisione
        N_revisione = Revisions.Text

        If V_vellalor = False Then
            GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
        Else
            GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
        End If

        ' Like EsportaStTemplate, this routine gets DataAvvio and DataClose as its first date pair
        ' and the reporting period as its second.
        Exp_StdPD(Colonne.Text, DataAvvio.Text, DataClose.Text, DataInizio.Text, DataFine.Text, Colonne.Text, N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)

        NomeFile = "ReportBudget_Journal_" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        Salva()

    End Sub

End Class
