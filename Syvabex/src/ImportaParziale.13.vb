' Builds and refreshes the grids on the import tabs of this form and reloads exchange rates for
' the projects the user has marked. Entering tab 2 or 3 reopens the synchro connection, runs a
' rate check and rebuilds that tab's grid. Entering tab 4 rebuilds the project grid from the
' per-workstation TempNomiBudget table. Clicks on the "Importa" column of the two rate grids write
' a Sel flag into per-workstation temp tables and rebuild the grid. Before that, they store the
' scroll row, current row and grid in the shared PosStart1, PosDgv1 and PosDaGrid fields. Button3
' deletes and reimports rates for every project whose temp row has Sel = 1.
Imports System.Runtime.InteropServices


Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the tab 4 project list into DataGridP and styles it entirely by column position, so
    ''' the SELECT list order and the index-based formatting below must change together.
    ''' </summary>
    Private Sub RidimensionaTab4()
        ' Only the first error is reported, and the failing query is saved through
        ' SalvaInTxtComando; Resume Next then carries on, so later failures such as an
        ' out-of-range column index are skipped silently.
        On Error GoTo Errore
        Dim Segnalato As Boolean
        sql = " SELECT  "
        sql = sql + vbCrLf + "  TP.IDAutonumber"
        sql = sql + vbCrLf + "       ,Descrizione"
        sql = sql + vbCrLf + "       ,TP.Sel"
        sql = sql + vbCrLf + "       ,TP.FieldPrev"
        sql = sql + vbCrLf + "       ,PR.FieldPrev AS FieldPrevHQ"
        ' Exactly two label columns are added for every language, keeping the column count fixed
        ' at 19 (indices 0 to 18) for the positional formatting below. TW reads the label for the
        ' temp row's IdWhat and CW the label for the project's IdWhat. Any code other than EN, ES,
        ' PO or FR, including an empty one, falls back to the IT columns.
        Select Case Id_LinguaClient
            Case "EN"
                sql = sql + vbCrLf + " , TW.EN"
                sql = sql + vbCrLf + " , CW.EN"
            Case "ES"
                sql = sql + vbCrLf + " , TW.ES"
                sql = sql + vbCrLf + " , CW.ES"
            Case "PO"
                sql = sql + vbCrLf + " , TW.PO"
                sql = sql + vbCrLf + " , CW.PO"
            Case "FR"
                sql = sql + vbCrLf + " , TW.FR"
                sql = sql + vbCrLf + " , CW.FR"
            Case Else
                sql = sql + vbCrLf + " , TW.IT"
                sql = sql + vbCrLf + " , CW.IT"
        End Select
        sql = sql + vbCrLf + "       ,Curr"
        sql = sql + vbCrLf + "       ,Budget"
        sql = sql + vbCrLf + "       ,BudgetSql"
        sql = sql + vbCrLf + " ,AumentiRev1"
        sql = sql + vbCrLf + " ,AumentiSql1"
        sql = sql + vbCrLf + " ,StornoRev1"
        sql = sql + vbCrLf + " ,StornoSql1"
        sql = sql + vbCrLf + " ,RigheImport"
        sql = sql + vbCrLf + " ,RigheHq"
        sql = sql + vbCrLf + "       ,ImpIdWhat"
        sql = sql + vbCrLf + "       ,ImpCambi"
        sql = sql + vbCrLf + "       ,TP.Id"
        ' The temp table name carries NomePc, so each workstation reads its own copy. The INNER
        ' JOIN drops temp rows that have no matching project, while the LEFT JOINs keep rows whose
        ' IdWhat has no CambiWhat entry and show an empty label.
        sql = sql + vbCrLf + " From TempNomiBudget" + NomePc + " TP"
        sql = sql + vbCrLf + " INNER Join Progetti PR on Pr.id=TP.Id"

        sql = sql + vbCrLf + " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        sql = sql + vbCrLf + " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql = sql + vbCrLf + " Order By descrizione"


        Apri_Cs()
        Elenco = New DataTable()
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportXls = Command.CommandText

        Elenco.Clear()
        ' The reader is fully consumed into Elenco, so the grid works from the in-memory table
        ' after Cs_close releases the connection.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridP.InitializeLifetimeService()


        ' Binding goes through a BindingSource, and each column's existing header cell is wrapped
        ' in an auto-filter header cell so the user can filter rows from the header.
        Dim BSource As BindingSource = New BindingSource(Elenco, Nothing)
        DataGridP.ReadOnly = False
        DataGridP.DataSource = BSource
        If DataGridP.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridP.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridP.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGridP.Refresh()

        ' LightYellow marks the local or remote value and AntiqueWhite its HQ or available
        ' counterpart. The pairs are 5/6 for the rate labels, 8/9 for budget, 10/11 for increases,
        ' 12/13 for decreases and 14/15 for local and HQ row counts.
        DataGridP.Columns(0).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(1).DefaultCellStyle.BackColor = Color.LightYellow


        DataGridP.Columns(2).DefaultCellStyle.BackColor = Color.White
        DataGridP.Columns(3).DefaultCellStyle.BackColor = Color.White

        DataGridP.Columns(4).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(5).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(6).DefaultCellStyle.BackColor = Color.AntiqueWhite


        DataGridP.Columns(7).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(8).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(9).DefaultCellStyle.BackColor = Color.AntiqueWhite


        DataGridP.Columns(10).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(11).DefaultCellStyle.BackColor = Color.AntiqueWhite


        DataGridP.Columns(12).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(13).DefaultCellStyle.BackColor = Color.AntiqueWhite


        DataGridP.Columns(14).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(15).DefaultCellStyle.BackColor = Color.AntiqueWhite


        ' Only columns 2 and 3 (Sel and FieldPrev) stay editable and are drawn white; the loops
        ' from 4 to the last column lock everything else, including the hidden columns.
        DataGridP.ReadOnly = False
        For i = 0 To 1
            DataGridP.Columns(i).ReadOnly = True
        Next

        For i = 2 To 3
            DataGridP.Columns(i).ReadOnly = False
        Next
        For i = 4 To 13
            DataGridP.Columns(i).ReadOnly = True
        Next

        For i = 14 To DataGridP.Columns.Count - 1
            DataGridP.Columns(i).ReadOnly = True
        Next
        ' Column 0 holds the temp table's IDAutonumber and is hidden but kept in the bound table.
        DataGridP.Columns(0).Visible = False
        DataGridP.Columns(1).Visible = True
        DataGridP.Columns(1).Width = 180
        DataGridP.Columns(2).Width = 70
        DataGridP.Columns(7).Width = 40

        ' Header texts follow the same language codes as the query, with Italian for any other
        ' code. Columns 2 and 7 are left out here, and column 2 gets its text just below.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridP.Columns(1).HeaderText = "Project -Double Click to Import Budget"
                DataGridP.Columns(3).HeaderText = "Field On Field is prevalent"
                DataGridP.Columns(4).HeaderText = "Field in HQ is Prevalent"
                DataGridP.Columns(5).HeaderText = "Apply Rates on field"
                DataGridP.Columns(6).HeaderText = "Apply Rates Available"
                DataGridP.Columns(8).HeaderText = "Budget Remote"
                DataGridP.Columns(9).HeaderText = "Budget Available"
                DataGridP.Columns(10).HeaderText = "Increase Remote"
                DataGridP.Columns(11).HeaderText = "Increase Available"
                DataGridP.Columns(12).HeaderText = "Decrease Remote"
                DataGridP.Columns(13).HeaderText = "Decrease Available"
                DataGridP.Columns(15).HeaderText = "Budgets Rows HQ"
                DataGridP.Columns(14).HeaderText = "Budgets Rows Local"
            Case "ES"
                DataGridP.Columns(1).HeaderText = "Proyecto - Haga doble clic para importar presupuesto"
                DataGridP.Columns(3).HeaderText = "Field en Field es predominante"
                DataGridP.Columns(4).HeaderText = "Field en HQ es predominante"
                DataGridP.Columns(5).HeaderText = "Aplicar tarifas en el campo"
                DataGridP.Columns(6).HeaderText = "Aplicar tarifas disponibles"
                DataGridP.Columns(8).HeaderText = "Presupuesto remoto"
                DataGridP.Columns(9).HeaderText = "Presupuesto disponible"
                DataGridP.Columns(10).HeaderText = "Aumentar remoto"
                DataGridP.Columns(11).HeaderText = "Aumentar disponible"
                DataGridP.Columns(12).HeaderText = "Disminuir remoto"
                DataGridP.Columns(13).HeaderText = "Disminuir disponible"
                DataGridP.Columns(15).HeaderText = "Filas Presupuestos en HQ"
                DataGridP.Columns(14).HeaderText = "Filas Presupuestos en  locales"
            Case "PO"
                DataGridP.Columns(1).HeaderText = "Projeto - Clique duas vezes para importar orçamento"
                DataGridP.Columns(3).HeaderText = "Campona Campo é predominante"
                DataGridP.Columns(4).HeaderText = "Campo na sede é prevalente"
                DataGridP.Columns(5).HeaderText = "Aplicar taxas no campo"
                DataGridP.Columns(6).HeaderText = "Aplicar taxas disponíveis"
                DataGridP.Columns(8).HeaderText = "Orçamento Remoto"
                DataGridP.Columns(9).HeaderText = "Orçamento disponível"
                DataGridP.Columns(10).HeaderText = "Aumentar o controlo remoto"
                DataGridP.Columns(11).HeaderText = "Aumento disponível"
                DataGridP.Columns(12).HeaderText = "Diminuir Remoto"
                DataGridP.Columns(13).HeaderText = "Diminuir disponível"
                DataGridP.Columns(15).HeaderText = "Orçamentos Linhas HQ"
                DataGridP.Columns(14).HeaderText = "Orçamentos Linhas Locais"
            Case "FR"
                DataGridP.Columns(1).HeaderText = "Projet - Double-cliquez pour importer le budget"
                DataGridP.Columns(3).HeaderText = "Le champ en Champ est prévalent"
                DataGridP.Columns(4).HeaderText = "Le champ en HQ est prévalent"
                DataGridP.Columns(5).HeaderText = "Appliquer les tarifs sur le champ"
                DataGridP.Columns(6).HeaderText = "Appliquer les tarifs disponibles"
                DataGridP.Columns(8).HeaderText = "Budget à distance"
                DataGridP.Columns(9).HeaderText = "Budget disponible"
                DataGridP.Columns(10).HeaderText = "Augmenter à distance"
                DataGridP.Columns(11).HeaderText = "Augmenter disponible"
                DataGridP.Columns(12).HeaderText = "Diminuer à distance"
                DataGridP.Columns(13).HeaderText = "Diminuer disponible"
                DataGridP.Columns(15).HeaderText = "Lignes de budgets au HQ"
                DataGridP.Columns(14).HeaderText = "Lignes de budgets locales"
            Case Else
                DataGridP.Columns(1).HeaderText = "Progetto - Fai doppio clic per importare il budget"
                DataGridP.Columns(3).HeaderText = "Field sul Field è prevalente"
                DataGridP.Columns(4).HeaderText = "Field in HQ è prevalente"
                DataGridP.Columns(5).HeaderText = "Tasso  in Loco"
                DataGridP.Columns(6).HeaderText = "Tasso Presente"
                DataGridP.Columns(8).HeaderText = "Budget remoto"
                DataGridP.Columns(9).HeaderText = "Budget disponibile"
                DataGridP.Columns(10).HeaderText = "Aumenti remoto"
                DataGridP.Columns(11).HeaderText = "Aumenti disponibile"
                DataGridP.Columns(12).HeaderText = "Diminuzioni remoto"
                DataGridP.Columns(13).HeaderText = "Diminuzioni disponibile"
                DataGridP.Columns(15).HeaderText = "Righe budget HQ"
                DataGridP.Columns(14).HeaderText = "Righe budget in loco"
        End Select

        DataGridP.Columns(2).HeaderText = "Import" + vbCrLf + "(Ctrl + Z/X)"


        ' This Select has a Case Else, so every language replaces the generic header set just
        ' above with a translated one.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridP.Columns(2).HeaderText = "Import Exchange Rates Application Parameters" + vbCrLf + "(Ctrl + Z/X)"
            Case "ES"
                DataGridP.Columns(2).HeaderText = "Parámetros Aplicación del tipo de cambio" + vbCrLf + "(Ctrl + Z/X)"
            Case "PO"
                DataGridP.Columns(2).HeaderText = "Parâmetros de Aplicação da Taxa de Câmbio" + vbCrLf + "(Ctrl + Z/X)"
            Case "FR"
                DataGridP.Columns(2).HeaderText = "Paramètres d'application du taux de change" + vbCrLf + "(Ctrl + Z/X)"
            Case Else
                DataGridP.Columns(2).HeaderText = "Parametri Applicazione Tassi Cambio" + vbCrLf + "(Ctrl + Z/X)"
        End Select


        DataGridP.Columns(2).Width = 90
        DataGridP.Columns(3).Width = 90
        DataGridP.Columns(4).Width = 90
        DataGridP.Columns(5).Width = 120
        DataGridP.Columns(6).Width = 120


        ' Columns 8 to 13 are the six amount columns, formatted with group separators and two
        ' decimals in the current culture. In an English culture, 1234567.5 shows as 1,234,567.50.
        For i = 8 To 13
            DataGridP.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridP.Columns(i).Width = 100
            DataGridP.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' RigheImport, RigheHq, ImpIdWhat, ImpCambi and TP.Id, from index 14 on, stay in the data
        ' but are not shown.
        For i = 14 To DataGridP.Columns.Count - 1
            DataGridP.Columns(i).Visible = False
        Next
        ' From here on, errors are skipped without a message. For example, Rows(0) on an empty
        ' result raises an error that is passed over.
        On Error Resume Next
        DataGridP.Rows(0).Selected = False
        Cursor.Current = Cursors.Default
        ' The scroll position and selected row come from the last click in this grid. A stale
        ' index that is out of range only raises an error, which is skipped.
        If IsNt(PosDgv1) = True Or Not PosDaGrid Is DataGridP Then
            Exit Sub
        End If

        DataGridP.FirstDisplayedScrollingRowIndex = PosStart1
        ' Clearing the top visible row and row 0 before selecting PosDgv1 keeps neither of them
        ' highlighted alongside the restored row.
        DataGridP.Rows(DataGridP.FirstDisplayedScrollingRowIndex).Selected = False
        DataGridP.Rows(0).Selected = False
        DataGridP.Rows(PosDgv1).Selected = True

        Exit Sub
Errore:
        ' Segnalato is only set after the first error, so one message and one saved query are
        ' produced per call however many steps fail.
        If Not Segnalato Then MsgBox(Err.Description) : SalvaInTxtComando(sql)
        Segnalato = True
        Resume Next
    End Sub
    ''' <summary>
    ''' Close runs before Open because ADO raises an error when opening an already open connection.
    ''' Under Resume Next, a Close on a closed connection or a failed Open does not stop the grid
    ''' rebuild.
    ''' </summary>
    Private Sub TabPage2_Enter(sender As System.Object, e As System.EventArgs) Handles TabPage2.Enter
        On Error Resume Next
        Cursor = Cursors.AppStarting
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)
        ' The fixed-rate check runs while the synchro connection is open, and the connection is
        ' closed again before the grid is rebuilt.
        ProcControllaCambiFissiLoco()

        cn_Synchro.Close()
        RidimensionaTab2()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same sequence as tab 2, but runs the euro-rate check and rebuilds the tab 3 grid.
    ''' </summary>
    Private Sub TabPage3_Enter(sender As System.Object, e As System.EventArgs) Handles TabPage3.Enter
        On Error Resume Next
        Cursor = Cursors.AppStarting
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)
        ProcControllaCambiEuroLoco()

        cn_Synchro.Close()
        RidimensionaTab3()
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Tab 4 needs no synchro connection; RidimensionaTab4 opens its own connection and reports its
    ''' own errors.
    ''' </summary>
    Private Sub TabPage4_Enter(sender As System.Object, e As System.EventArgs) Handles TabPage4.Enter
        On Error Resume Next
        Cursor = Cursors.AppStarting

        RidimensionaTab4()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' When IsNt is true for either Id_sede or NomeDbSynchro, the handler returns before asking the
    ''' user anything.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If IsNt(Id_sede) = True Then
            Exit Sub
        End If
        If IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If
        If MsgBox("Load Exchange Rates ? ", vbYesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ' From here on, errHandler shows the message, closes the connection and ends the load, so
        ' a synchro connection that does not open stops it before the deletes and no "Done" is
        ' shown.
        On Error GoTo errHandler
        ProgressBar1.Visible = True
        ' This handler opens cn_Synchro with ConnServer, unlike the tab handlers, which use
        ' StringaSynchro.
        cn_Synchro.Open(ConnServer)

        ProgressBar1.Visible = True
        Comunica.Visible = True
        ' Repainting here makes the progress bar and status label visible before the long deletes
        ' and imports block the UI thread.
        Refresh()
        Refresh()

        ' Both deletes run on cn and remove only rows whose IDProgetto matches a Sel = 1 row in
        ' this workstation's TempNomiBudget. Projects with Sel = 0 keep their rates, and both
        ' tables are cleared for the selected projects before either import starts.
        sql = "DELETE FROM CambiFissi "
        sql = sql + vbCrLf + " WHERE EXISTS (SELECT Id  from TempNomiBudget" + NomePc + " where  id = CambiFissi.IDProgetto and Sel = 1)"
        cn.Execute(sql)

        sql = "DELETE FROM Cambi "
        sql = sql + vbCrLf + " WHERE EXISTS (SELECT Id  from TempNomiBudget" + NomePc + " where  id = Cambi.IDProgetto and Sel = 1)"
        cn.Execute(sql)

        Comunica.Text = "Cambi Fissi"
        ' The label is updated before each import so the user can see which of the two phases is
        ' running; both imports receive the local and the synchro database names.
        Import_CambiFissi(Nome_Db, NomeDbSynchro)
        Comunica.Text = "Cambi Fissi a  Euro"
        Import_cambi(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()

        MsgBox("Done!!!!!")
        ' The form is rebuilt only after a successful load; the error path shows the message,
        ' closes cn_Synchro only if it is open, and hides the progress bar.
        Ridimensiona()
        Exit Sub
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ProgressBar1.Visible = False
    End Sub

    Private Sub DataGridTFV_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridTFV.CellMouseClick
        On Error Resume Next
        If DataGridTFV Is Nothing Then Exit Sub
        If IsNt(DataGridTFV.Rows.Count) = True Then
            Exit Sub
        End If
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub
        ' Only a click in the column named "Importa" changes data; clicks in any other column do
        ' nothing.
        Select Case DataGridTFV.Columns(e.ColumnIndex).Name
            Case "Importa"
                Dim importa As Integer
                ' The negated result of ControllaCheckCell is written unchanged into Sel for this
                ' project.
                importa = ControllaCheckCell(DataGridTFV, e.ColumnIndex)
                importa = importa * -1

                ' Scroll row, current row and grid are stored before the rebuild. RidimensionaTab4
                ' restores a selection only when PosDaGrid is DataGridP, so these values do not
                ' drive a restore there.
                PosStart1 = DataGridTFV.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridTFV.CurrentRow.Index
                PosDaGrid = DataGridTFV


                sql = "create table [TempCambiFissi" + NomePc + "] ("
                sql = sql + vbCrLf + " [IDNum] int Not NULL identity(1,1)"
                sql = sql + vbCrLf + " ,  [IdProgetto] int NULL"
                sql = sql + vbCrLf + " ,  [IdWhat] int NULL"
                sql = sql + vbCrLf + " ,  [Sel] BIT NOT NULL Default '0'"
                sql = sql + vbCrLf + " ,  [IdValuta] Int  NULL"
                sql = sql + vbCrLf + " ,  [IdValutaReport] Int  NULL"
                sql = sql + vbCrLf + " ,  [IsoVal] NVarchar(5)  NULL"
                sql = sql + vbCrLf + " ,  [IsoValReport] NVarchar(5) NULL"
                sql = sql + vbCrLf + " ,  [MediaLoco] Decimal(18, 6) NULL"
                sql = sql + vbCrLf + " ,  [Giusto] BIT NOT NULL Default '0'"
                sql = sql + vbCrLf + " ,  [GiustoPrima] BIT NOT NULL Default '0'"
                sql = sql + vbCrLf + " ,  [MediaHq] Decimal(18,6) NULL"
                sql = sql + vbCrLf + " ,  [GiustoHQ] BIT NOT NULL Default '0'"
                sql = sql + vbCrLf + " ,  [GiustoHQPrima] BIT NOT NULL Default '0'"


                ' The update keys on IdProgetto, so every row of that project in TempCambiFissi
                ' gets the same Sel value. If the IdProgetto cell is empty, the statement ends in
                ' "IdProgetto=" and fails, the failure is skipped, and the grid is still rebuilt.
                If DataGridTFV.Columns(e.ColumnIndex).Name = "Importa" Then
                    sql = "update TempCambiFissi" + NomePc + " set Sel = " & importa
                    sql = sql + vbCrLf + " where  IdProgetto=" & DataGridTFV.Rows(DataGridTFV.CurrentRow.Index).Cells("IdProgetto").Value
                    cn.Execute(sql)
                End If
                RidimensionaTab2()
        End Select
    End Sub
    ''' <summary>
    ''' Same toggle as DataGridTFV, but for the euro rates in TempCambi, followed by a rebuild of
    ''' tab 3.
    ''' </summary>
    Private Sub DataGridTFE_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridTFE.CellMouseClick
        On Error Resume Next
        If DataGridTFE Is Nothing Then Exit Sub
        If IsNt(DataGridTFE.Rows.Count) = True Then
            Exit Sub
        End If
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub
        Select Case DataGridTFE.Columns(e.ColumnIndex).Name
            Case "Importa"
                Dim importa As Integer
                importa = ControllaCheckCell(DataGridTFE, e.ColumnIndex)
                importa = importa * -1

                PosStart1 = DataGridTFE.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridTFE.CurrentRow.Index
                PosDaGrid = DataGridTFE

                If DataGridTFE.Columns(e.ColumnIndex).Name = "Importa" Then
                    ' Unlike the fixed-rate grid, this update keys on IDNum, so only the clicked
                    ' rate row changes, not every row of its project.
                    sql = "update TempCambi" + NomePc + " set Sel = " & importa
                    sql = sql + vbCrLf + " where  IDNum=" & DataGridTFE.Rows(DataGridTFE.CurrentRow.Index).Cells("IDNum").Value
                    cn.Execute(sql)
                End If
                RidimensionaTab3()
        End Select
    End Sub

End Class
