' Imports reference tables from a synchronization database into the main database in a fixed
' order, then offers to import each project's budget. The click handler runs every Import_ step in
' sequence, with currencies first as its on-screen note requires, and writes each stage's name
' into Comunica. The bulk steps share cn_Synchro opened with ConnServer. The per-project budget
' steps reopen it with StringaSynchro, once for each confirmed row of DataGrid1. Any runtime error
' is shown in a message box and execution resumes at the next statement.
Imports ADODB
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Public WithEvents Comunica As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Label51 As System.Windows.Forms.Label
    Public WithEvents DataGridD As System.Windows.Forms.DataGridView
    Public WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridTFV As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridTFE As System.Windows.Forms.DataGridView
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents ButtonRates As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridP As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Row index for the budget loop in Command10_Click, reset to 0 just before the loop starts.
    ''' </summary>
    Dim pos As Integer

    ''' <summary>
    ''' Returns without any message when IsNt reports the site id or the synchro database name as
    ''' empty, and otherwise asks for confirmation before doing any work.
    ''' </summary>
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click


        Dim Risp As Microsoft.VisualBasic.MsgBoxResult


        If IsNt(Id_sede) = True Then
            Exit Sub
        End If

        If IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If

        Risp = Microsoft.VisualBasic.MsgBox("Importo i Budget ? ", MsgBoxStyle.YesNo)
        ' Answering No does nothing, since all the work sits in the Else branch.
        If Risp = MsgBoxResult.No Then

        Else
            ProgressBar1.Visible = True

            ' From here on, a failing step shows its error text and execution continues with the
            ' following statement, so later imports still run.
            On Error GoTo Err_Command10

            ' This connection serves every bulk import below and is closed before the budget loop,
            ' which opens it again with a different connection string.
            cn_Synchro.Open(ConnServer)


            Comunica.Visible = True
            Comunica.Text = "Valute Obbligatoriamente per prime!!!"
            ' Repainting the form makes the stage label visible while the synchronous import runs.
            Me.Refresh()
            Import_valute(Nome_Db, NomeDbSynchro)


            Comunica.Text = "Valute Loco"
            Me.Refresh()

            Import_valuteLoco(Nome_Db, NomeDbSynchro)

            Comunica.Text = "tipo_infoamministrative"
            Me.Refresh()

            Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)


            Comunica.Text = "finanziatore"
            Me.Refresh()

            Import_finanziatore(Nome_Db, NomeDbSynchro)


            Comunica.Text = "Class CEE"
            Me.Refresh()
            Import_GruppiCogeRiclCee(Nome_Db, NomeDbSynchro)

            Comunica.Text = "gruppicoge"
            Me.Refresh()
            Import_gruppicoge(Nome_Db, NomeDbSynchro)


            Comunica.Text = "tipi_di_conto"
            Me.Refresh()

            Comunica.Text = "Titoli Budget Lines"
            Me.Refresh()
            Import_ContiTitoli(Nome_Db, NomeDbSynchro)


            Comunica.Text = "conti"
            Me.Refresh()
            Import_conti(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiBadge"
            Me.Refresh()
            Import_ContiBadge(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiDipendenze"
            Me.Refresh()
            Import_ContiDipendenze(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiForfait"
            Me.Refresh()
            Import_ContiForfait(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ContiOneriStruttura"
            Me.Refresh()
            Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)

            Comunica.Text = "progetti"
            Me.Refresh()

            ' The checkbox state is passed as Managment to the project and report-date imports
            ' only.
            Dim Managment As Boolean = False

            If CheckBox1.CheckState = CheckState.Checked Then
                Managment = True
            End If

            Import_progetti(Nome_Db, NomeDbSynchro, Managment)

            Comunica.Text = "datereport"
            Me.Refresh()
            Import_datereport(Nome_Db, NomeDbSynchro, Managment)


            Comunica.Text = "info_amministrative"
            Me.Refresh()
            Import_info_amministrative(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiDipendenze"
            Me.Refresh()
            Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiReports"
            Me.Refresh()
            Import_ProgettiReports(Nome_Db, NomeDbSynchro)

            Comunica.Text = "ProgettiSedi"
            Me.Refresh()
            Import_ProgettiSedi(Nome_Db, NomeDbSynchro)

            Comunica.Text = "contatti"
            Me.Refresh()
            Import_contatti(Nome_Db, NomeDbSynchro)

            Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)

            ' PuliziaContatti runs after both contact imports, so it sees the merged contacts.
            PuliziaContatti()

            Comunica.Text = "contattidaelenco"
            Me.Refresh()

            Ridimensiona()

            ' The connection must be closed here because each confirmed budget row opens it again.
            cn_Synchro.Close()


            pos = 0
            ' Visits rows 0 to Count-1; with 3 rows, the loop stops when pos reaches 3. Rows whose
            ' Budget cell is empty according to IsNt are skipped without a prompt.
            Do Until pos = DataGrid1.Rows.Count

                If IsNt(DataGrid1.Rows(pos).Cells.Item("Budget").Value) = True Then

                Else

                    Risp = MsgBox("Vuoi importare il budget del progetto " & DataGrid1.Rows(pos).Cells.Item("descrizione").Value & " ?", MsgBoxStyle.YesNo)

                    If Risp = MsgBoxResult.Yes Then
                        ' For each project the user confirms, the connection is opened with
                        ' StringaSynchro and closed again after the budget import.
                        cn_Synchro.Open(StringaSynchro)

                        Dim IdProgetto As Double

                        ' The grid's id value is converted implicitly to Double before it is
                        ' passed to the budget import.
                        IdProgetto = DataGrid1.Rows(pos).Cells.Item("id").Value

                        ImportaTabBudegtInMainDb(IdProgetto, Nome_Db, NomeDbSynchro)

                        cn_Synchro.Close()

                        ' AggRiepBudget runs after the synchro connection is closed, using the
                        ' same project id.
                        AggRiepBudget(IdProgetto)
                    End If

                End If


                ' Errors in later rows are still reported by the handler.
                On Error GoTo Err_Command10
                pos = pos + 1
            Loop

            ' A Close on an already closed connection is tolerated here, because errors are
            ' ignored from this point.
            On Error Resume Next
            cn_Synchro.Close()


            Me.Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar1.Visible = False

            Comunica.Visible = False

            Exit Sub

' Only reached through an error. After showing Err.Description, Resume Next continues after the
' failing statement, including inside the loop, so a failed row does not stop the rows after it.
Err_Command10:
            MsgBox(Err.Description)
            Resume Next
        End If


    End Sub

End Class
