' Manages the year-end closing form: it resizes its grids, cleans up on close and fills the site
' and project pickers. It works through shared state, namely the connection cn, the sql string,
' NomePc and the temporary table names. Each drop is tied to the machine through NomePc or one of
' the NomeTabella values. On resize, the grids are sized against VDiffCambio1, and the checkboxes
' decide which exchange-difference grid is shown. Closing drops the temporary tables and resets
' the shared ids. The project and site lists depend on C_Progetto, Id_DataBilancio and C_Sede.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' On Error Resume Next keeps the layout going when a control is missing or a size goes
	''' negative on a very small form.
	''' </summary>
	Private Sub ChiusurPerFineEs_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next
        Label21.Width = Me.Width
        ' BoundsSpecified leaves out Height, so the 0 passed for height is ignored and only X, Y
        ' and Width change.
        Label21.SetBounds(0, 0, Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' VDiffCambio1 is sized first because every grid below reads its size. For example, a form
        ' 800 wide gives VDiffCambio1 a width of 771. Most grids then get 759, the difference
        ' grids 671 and DataGridCPr_Cr 753.
        VDiffCambio1.Width = Me.Width - 29
        VDiffCambio1.Height = Me.Height - VDiffCambio1.Top - 45
        '=================Partita Doppia
        DataGridCCG.Width = VDiffCambio1.Width - 12
        ' Each grid's height is what is left of VDiffCambio1 below the grid's own Top, minus 60.
        DataGridCCG.Height = VDiffCambio1.Height - DataGridCCG.Top - 60

        DataGrid1.Width = VDiffCambio1.Width - 12
        DataGrid1.Height = VDiffCambio1.Height - DataGrid1.Top - 60

        DGADataGrid1.Width = VDiffCambio1.Width - 12
        DGADataGrid1.Height = VDiffCambio1.Height - DGADataGrid1.Top - 60

        DataGridDif2.Width = VDiffCambio1.Width - 12
        DataGridDif2.Height = VDiffCambio1.Height - DataGridDif2.Top - 60
        '=================Files temporanei
        DataGridGV.Width = VDiffCambio1.Width - 12
        DataGridGV.Height = VDiffCambio1.Height - DataGridGV.Top - 60

        DataGridC_Trasf.Width = VDiffCambio1.Width - 12
        DataGridC_Trasf.Height = VDiffCambio1.Height - DataGridC_Trasf.Top - 60

        DataGridCheckF.Width = VDiffCambio1.Width - 12
        DataGridCheckF.Height = VDiffCambio1.Height - DataGridCheckF.Top - 60

        DataGridRisc.Height = VDiffCambio1.Height - DataGridRisc.Top - 60
        DataGridRisc.Width = VDiffCambio1.Width - 12

        DataGridCPO.Height = VDiffCambio1.Height - DataGridCPO.Top - 60
        DataGridCPO.Width = VDiffCambio1.Width - 12

        DataGridCApp.Height = VDiffCambio1.Height - DataGridCApp.Top - 60
        DataGridCApp.Width = VDiffCambio1.Width - 12

        DataGridChiusuraEvdarex.Height = VDiffCambio1.Height - DataGridChiusuraEvdarex.Top - 60
        DataGridChiusuraEvdarex.Width = VDiffCambio1.Width - 12

        DataGridDiffC.Height = VDiffCambio1.Height - DataGridDiffC.Top - 60
        DataGridDiffC.Width = VDiffCambio1.Width - 100


        DataGridDiffCComp.Height = VDiffCambio1.Height - DataGridDiffCComp.Top - 60
        DataGridDiffCComp.Width = VDiffCambio1.Width - 100


        DataGridDiffCCompPr.Height = VDiffCambio1.Height - DataGridDiffCCompPr.Top - 60
        DataGridDiffCCompPr.Width = VDiffCambio1.Width - 100


        ' A CheckState of 1 means Checked. CheckBox2 is tested first, so it wins over CheckBox5,
        ' and exactly one of the three difference grids stays visible.
        If CheckBox2.CheckState = 1 Then
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = True
            DataGridDiffCCompPr.Visible = False
        ElseIf CheckBox5.CheckState = 1 Then
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = True
        Else
            DataGridDiffC.Visible = True
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = False
        End If

        DataGridCPr_Cr.Height = VDiffCambio1.Height - DataGridCPr_Cr.Top - 60
        DataGridCPr_Cr.Width = VDiffCambio1.Width - 18

        DataGridCaOng.Height = VDiffCambio1.Height - DataGridCaOng.Top - 60
        DataGridCaOng.Width = VDiffCambio1.Width - 100


        DataGrGaOng1.Height = VDiffCambio1.Height - DataGrGaOng1.Top - 60
        DataGrGaOng1.Width = VDiffCambio1.Width - 100

    End Sub
	''' <summary>
	''' On Error Resume Next lets each DROP fail silently when the table does not exist or is
	''' already gone, so Back_Form is still reached.
	''' </summary>
	Private Sub ChiusurPerFineEs_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' The shared ids and counters are reset so that the next opening of the form starts with
		' no leftover selection.
		sql = ""
		Sede_Passaggio = 0
		N_rigaCCG = 0
		N_transizione = 0
		N_RigaGV = 0
		Id_Progetto = 0
		C_SedeCompetenza = 0
		Id_sede = 0
		Id_Valuta = 0
		Id_Fornitore = 0
		Id_Contatto = 0
		Id_SedeAmm = 0
		N_Badge = ""

		' The table names end in NomePc, so only this machine's working tables are dropped.
		cn.Execute("DROP TABLE  ChiusuraField" & NomePc)
		cn.Execute("DROP TABLE  ChiusureFE" & NomePc)
		cn.Execute("DROP TABLE  PartitaDoppiaDiffCambi" & NomePc)

		' Some table names come from fields of ChiusurPerFineEsRidimensiona, so that state must
		' still hold its names when this form closes.
		cn.Execute("drop TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaC_Trasf)
		cn.Execute("drop TABLE " & NomeTabellaGv)
		cn.Execute("drop TABLE " & NomeTabellaArr)
		cn.Execute("drop TABLE " & NomeTabellaArrDC)
		cn.Execute("drop table " & NomeTabellaCCG)
		cn.Execute("drop table " & NomeTabellaCPO)
		cn.Execute("drop table " & NomeTabellaRR)
		cn.Execute("drop table " & NomeTabellaUFC)
		cn.Execute("drop TABLE " & NomeTabellaCPr_Cr)
		cn.Execute("drop TABLE " & NomeTabellaCaONG)
		cn.Execute("drop table " & NomeTabellaUFC & "Compact")
		cn.Execute("drop TABLE " & NomeTabellaOneriaONG)


		sql = " DROP TABLE " & NomeTabellaCCG
		cn.Execute(sql)
		sql = "DROP TABLE  PartitaDoppiaDiffCambi" & NomePc
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaArr
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaArrDC
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaArrDC
		cn.Execute(sql)


		sql = "DROP TABLE " & NomeTabellaGv
		cn.Execute(sql)
		sql = "DROP TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaC_Trasf
		cn.Execute(sql)
		sql = "DROP TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaDareC_Trasf
		cn.Execute(sql)

		sql = "DROP TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaC_Trasf
		cn.Execute(sql)
		sql = "DROP TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaDareC_Trasf
		cn.Execute(sql)

		sql = "DROP TABLE " & NomeTabellaCPO
		cn.Execute(sql)
		sql = "DROP TABLE ChiusuraField" & NomePc
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaRR
		cn.Execute(sql)

		sql = "DROP TABLE " & NomeTabellaUFC
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaCPO
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaUFC
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaUFC & "Compact"
		cn.Execute(sql)

		sql = "DROP TABLE " & NomeTabellaCPr_Cr
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaCPr_Cr
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaCaONG
		cn.Execute(sql)
		sql = "DROP TABLE " & NomeTabellaOneriaONG
		cn.Execute(sql)

		sql = " DROP TABLE  ChiusuraFE" & NomePc
		cn.Execute(sql)
		' Back_Form runs last, after the cleanup.
		Back_Form()
	End Sub
	Private Sub DCSede_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		' A KeyValue of 46 is the Delete key. It clears the chosen site, both the id and the shown
		' text.
		If e.KeyValue = 46 Then
			C_Sede = 0
			DCSede.Text = ""
		Else
		End If
	End Sub
	Private Sub CaricaDcSedi()
        ' C_Sede is set to 0 when IsNt flags it, so the CaricaValore lookup below receives a
        ' number.
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If

        sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede "
        sql = sql & vbCrLf & ", E.città "
        sql = sql & vbCrLf & " From elencosedi E"
        ' With a project chosen, only the sites that appear as idsedecompetenza on that project's
        ' PartitaDoppia rows are listed. GROUP BY removes the duplicates the join creates. With no
        ' project, every site is listed.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " INNER JOIN Partitadoppia P on P.idsedecompetenza = E.idSede"
            sql = sql & vbCrLf & " Where P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " E.Idsede "
            sql = sql & vbCrLf & ", E.città "
        End If
        sql = sql & vbCrLf & " ORDER BY città"
        Call CaricaCB(DCSede, sql, "Città", "idsede")

        ' Errors are ignored from here on only, so a failed name lookup leaves the combo text
        ' unchanged while a failure in loading the list still raises.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)


    End Sub
	''' <summary>
	''' Drops a subset of the working tables and then calls Me.Close. Closing fires FormClosed,
	''' which drops the rest and resets the shared ids.
	''' </summary>
	Private Sub CommandClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

		On Error Resume Next
		sql = ""
		Sede_Passaggio = 0
		N_rigaCCG = 0
		N_transizione = 0
		Sede_Passaggio = 0
		N_RigaGV = 0
		cn.Execute("DROP TABLE  ChiusuraField" & NomePc)
		cn.Execute("DROP TABLE  PartitaDoppiaDiffCambi" & NomePc)
		cn.Execute("drop TABLE " & ChiusurPerFineEsRidimensiona.NomeTabellaC_Trasf)
		cn.Execute("drop TABLE " & NomeTabellaGv)
		cn.Execute("drop TABLE " & NomeTabellaArr)
		cn.Execute("drop TABLE " & NomeTabellaArrDC)
		cn.Execute("drop table " & NomeTabellaCCG)

		cn.Execute("drop table " & ChiusurPerFineEsRidimensiona.NomeTabellaDareC_Trasf)

		cn.Execute("drop table " & NomeTabellaRR)
		cn.Execute("drop table " & NomeTabellaUFC)

		Me.Close()
	End Sub
	''' <summary>
	''' Lists only the projects that have at least one PartitaDoppia row dated after
	''' Id_DataBilancio, ordered by short title.
	''' </summary>
	Private Sub CaricaDcProgetti()
        'Carico il DataCombo DCProgetto

        sql = "Select id,titolobreve from progetti PP"
        sql = sql & vbCrLf & "  where exists"
        sql = sql & vbCrLf & "   (select idprogettorendiconto from PartitaDoppia P "
        sql = sql & vbCrLf & "  where P.idprogettorendiconto = PP.id "
        ' StringaData turns Id_DataBilancio into the date literal used in the SQL text.
        sql = sql & vbCrLf & "  and DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & "  ) "
        sql = sql & vbCrLf & "  order by titolobreve"

        CaricaCB3(DcProgettoL, sql, "titolobreve", "id")
    End Sub
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        ' The handler leaves when nothing is selected, so C_Progetto keeps its previous value.
        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Cursor = Cursors.Default
        DataBItem.Focus()
    End Sub
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        ' On entering the combo, its text is rebuilt from C_Progetto, so it always shows the
        ' stored project rather than leftover typed text.
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

		' The whole text is selected, so typing replaces it.
		DcProgettoL.Select(0, VB.Len(DcProgettoL.Text))

	End Sub

	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		' Character 13 is Enter. Marking it handled stops the default key processing and moves the
		' focus on to DataBItem.
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
			DataBItem.Focus()
		End If
	End Sub

End Class
