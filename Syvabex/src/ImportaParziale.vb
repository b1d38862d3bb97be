' Runs a fixed chain of Import_ routines over the databases named by Nome_Db and NomeDbSynchro
' when Command10 is clicked, after the user confirms. Before each call the current step is written
' to Comunica and the form is repainted. Contact groupings are pruned on the main connection cn
' before contacts are imported. A second pass over DataGrid1 then offers, row by row, to import
' each project's budget through ImportaTabBudegtInMainDb and AggRiepBudget. Errors jump to one
' handler that shows the message and resumes with the next statement, so one failed step does not
' stop the run.
Imports VB = Microsoft.VisualBasic
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Label51 As System.Windows.Forms.Label
    Public WithEvents DataGridD As System.Windows.Forms.DataGridView
    Public WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents ButtonKind As System.Windows.Forms.Button
    Public WithEvents ButtonRates As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridTFV As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridTFE As System.Windows.Forms.DataGridView
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridP As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Row index into DataGrid1 for the budget pass. It is a field, not a local, and is reset to 0
    ''' before the loop, so after the handler ends it still holds the last index reached.
    ''' </summary>
    Dim C_rig As Integer

    Public WithEvents Comunica As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        ' Leaves at once, before any prompt, when IsNt holds for Id_sede or for NomeDbSynchro.
        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub
        Dim messaggio As MsgBoxResult

        messaggio = VB.MsgBox("Importo i Budget dal Loco? ", MsgBoxStyle.YesNo)
        If messaggio = MsgBoxResult.No Then
            Exit Sub
        End If

        If 1 = 1 Then
            CmdPlay_Click(Me)

            ' Errors raised before this point, in the prompt or in CmdPlay_Click, are not routed
            ' to errori.
            On Error GoTo errori

            Comunica.Visible = True
            Comunica.Text = ""
            ' For the table imports cn_Synchro is opened with ConnServer. It is closed before the
            ' budget pass, which reopens it with StringaSynchro.
            cn_Synchro.Open(ConnServer)

            Comunica.Text = "Valute Obbligatoriamente per prime!!!"
            ' Refresh repaints the form so the status text shows before the next synchronous
            ' import holds the UI thread.
            Refresh()
            ' The status text requires currencies first, so new steps belong after Import_valute
            ' and Import_valuteLoco.
            Call Import_valute(Nome_Db, NomeDbSynchro)

            Comunica.Text = "Valute Loco"
            Refresh()
            Call Import_valuteLoco(Nome_Db, NomeDbSynchro)


            Comunica.Text = "tipo_infoamministrative"
            Refresh()
            Call Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)

            Comunica.Text = "finanziatore"
            Refresh()
            Call Import_finanziatore(Nome_Db, NomeDbSynchro)

            Comunica.Text = "gruppicoge"
            Refresh()
            Call Import_gruppicoge(Nome_Db, NomeDbSynchro)

            Comunica.Text = "tipi_di_conto"
            Refresh()
            Comunica.Text = "Titoli Budget Lines"
            Refresh()
            Call Import_ContiTitoli(Nome_Db, NomeDbSynchro)

            Comunica.Text = "conti"
            Refresh()
            Call Import_conti(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiBadge"
            Refresh()
            Call Import_ContiBadge(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiForfait"
            Refresh()
            Call Import_ContiForfait(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiOneriStruttura"
            Refresh()
            Call Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)

            Comunica.Text = "progetti"
            Refresh()
            ' One checkbox drives two choices. When checked, projects come from
            ' Import_progettiPrevLoco and datereport is imported with SoloSede True. When
            ' unchecked, Import_progetti is used and SoloSede stays False.
            If CheckBox1.Checked = True Then
                Call Import_progettiPrevLoco(Nome_Db, NomeDbSynchro)
            Else
                Call Import_progetti(Nome_Db, NomeDbSynchro)
            End If

            Comunica.Text = "datereport"
            Refresh()
            Dim SoloSede As Boolean = False
            If CheckBox1.CheckState = CheckState.Checked Then
                SoloSede = True
            End If
            Call Import_datereport(Nome_Db, NomeDbSynchro, SoloSede)


            Comunica.Text = "info_amministrative"
            Refresh()
            Call Import_info_amministrative(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiDipendenze"
            Refresh()
            Call Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiReports"
            Refresh()
            Call Import_ProgettiReports(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiSedi"
            Refresh()
            Call Import_ProgettiSedi(Nome_Db, NomeDbSynchro)


            Comunica.Text = "contatti"
            Refresh()

            ' Runs on cn, the main connection, before contacts are imported. It removes rows whose
            ' idCancella or IdNuovo is 0, or whose two ids are equal. For example, a row with
            ' idCancella=5 and IdNuovo=5 is deleted.
            cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=0")
            cn.Execute(" DELETE  from  contattiRaggruppa  where IdNuovo=0")
            cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=IdNuovo")


            Call Import_contatti(Nome_Db, NomeDbSynchro)
            Call Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)

            'e lancio la pulizia dei contatti
            PuliziaContatti()

            Ridimensiona()
            cn_Synchro.Close()

            '''a  qual punto popolo la tabella projectbudget partendo DA DataGrid1, cioè i progetti importati
            On Error GoTo errori

            ' From here a failed budget import shows its message through errori.
            C_rig = 0
            Do While C_rig < DataGrid1.Rows.Count
                ' Only rows for which IsNt is false on the budget cell get a prompt. Other rows
                ' are only passed over by the selection step below.
                If Not IsNt(DataGrid1.Rows(C_rig).Cells("budget").Value) Then
                    Dim ris As VB.MsgBoxResult
                    ris = VB.MsgBox("Vuoi importare il budget del progetto " & DataGrid1.Rows(C_rig).Cells("descrizione").Value & " ?", MsgBoxStyle.YesNo)
                    If ris = MsgBoxResult.Yes Then
                        ' Each accepted project opens cn_Synchro on StringaSynchro and closes it
                        ' before AggRiepBudget, so the connection is closed again between rows.
                        cn_Synchro.Open(StringaSynchro)

                        Dim idProgetto_DaImpostare As Double
                        ' The grid id goes through CDbl. A non-numeric id raises an error that
                        ' errori reports, and Resume Next then carries on with the budget import
                        ' call.
                        idProgetto_DaImpostare = CDbl(DataGrid1.Rows(C_rig).Cells("id").Value)

                        Call ImportaTabBudegtInMainDb(idProgetto_DaImpostare, Nome_Db, NomeDbSynchro)

                        cn_Synchro.Close()


                        'TabReprotBudgetTemp
                        AggRiepBudget(idProgetto_DaImpostare)
                    End If
                End If
                ' Moves the grid selection to the next row. Past the last row the index is out of
                ' range and the error is ignored.
                On Error Resume Next
                DataGrid1.Rows(C_rig).Selected = False
                C_rig = C_rig + 1
                DataGrid1.Rows(C_rig).Selected = True
                On Error GoTo errori
            Loop
            ' This second close runs with errors ignored, because the connection may already be
            ' closed by the loop.
            On Error Resume Next
            cn_Synchro.Close()


            Cursor = System.Windows.Forms.Cursors.Default
            ' Resets the cursor and calls CmdStop_Click, pairing with the CmdPlay_Click call made
            ' at the start.
            CmdStop_Click(Me)

            Comunica.Text = "Done!!!"
            ProgressBar1.Visible = False

            Exit Sub
errori:
            ' Resume Next continues after the statement that failed. For a failed Import_ call
            ' that is the next status step: a failure in Import_conti shows its description, and
            ' then the ContiBadge step runs.
            MsgBox(Err.Description)
            Resume Next
        End If
    End Sub

End Class
