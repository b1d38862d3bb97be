' Lets the user filter and view double-entry movements from the partitadoppia table. Load resets
' the shared C_ filter codes, copies any Id_ values a caller set beforehand into them, raises
' Ripeti when at least one was supplied, and fills every combo through CaricaCB1. The next
' Activated event checks Ripeti, optionally takes dates from an open budget report form, calls
' VisualizzaFiltri and runs exactly one of the Ridimensiona routines chosen by the check boxes.
' FormClosed clears the Id_ and C_ values again, and Resize keeps the grids filling the form.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled in Load with the currencies used in the ledger table, showing Descrizione and holding
    ''' IdValuta.
    ''' </summary>
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Overwritten in Activated with the start date of an open budget report form.
    ''' </summary>
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Set in Activated to mirror Option50 of an open budget report form.
    ''' </summary>
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' Always checked in Activated when either budget report form is open.
    ''' </summary>
    Public WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Lists only sedi that appear as idsede in partitadoppia.
    ''' </summary>
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DataGrid3 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Runs before the first Activated, so every value set here is in place when Activated reads
    ''' Ripeti.
    ''' </summary>
    Private Sub MovimentiFiltri_Pd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failing statement, such as a query inside CaricaCB1, is skipped and Load carries on,
        ' so a failed fill leaves that combo empty instead of stopping the form.
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormMovimentiFiltri_Pd()
        TraduciCheckErr()
        ' When V_vellalor is True the AICS controls are hidden; when False the partners check is
        ' hidden, so only one of the two is ever offered.
        If Identificasede.V_vellalor = True Then
            CheckAICS.Visible = False
            Label62.Visible = False
        End If
        If Identificasede.V_vellalor = False Then
            CheckPartners.Visible = False
        End If
        ' Set before the currency query below, which splices this name into its table references.
        NomeContabilità = "Partitadoppia"

        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = False
        ' Width is form width minus 25 minus the grid's left edge; with a form 1000 wide and Left
        ' 10 that gives 965. Abs keeps the size positive on a very small form: width 20, Left 10
        ' gives 15.
        DataGrid1.Width = System.Math.Abs(Me.Width - 25 - DataGrid1.Left)
        DataGrid1.Height = System.Math.Abs(Me.Height - DataGrid1.Top - 50)
        DataGrid2.Width = System.Math.Abs(Me.Width - 25 - DataGrid2.Left)
        DataGrid2.Height = System.Math.Abs(Me.Height - DataGrid2.Top - 50)
        DataGrid3.Width = System.Math.Abs(Me.Width - 25 - DataGrid3.Left)
        DataGrid3.Height = System.Math.Abs(Me.Height - DataGrid3.Top - 50)


        ' Filter codes are zeroed first, so only the ids a caller supplied survive into the
        ' filter.
        C_Sede = 0

        C_tipo = 0

        C_SedeComp = 0

        C_Fornitore = 0

        C_Sede = 0

        C_Valuta = 0
        ' Cleared here and raised by each supplied id below; Activated runs the filter once when
        ' it finds it True.
        Ripeti = False


        ' A caller-set Id_gruppoMastro is copied and raises Ripeti; otherwise the code falls back
        ' to 0.
        If IsNt(Id_gruppoMastro) = False Then
            C_gruppoMastro = Id_gruppoMastro
            Ripeti = True
        Else
            C_gruppoMastro = 0
        End If

        Pos2 = 0


        ' Balance and fiscal-year dates are computed once per opening and kept in shared
        ' variables.
        C_DataBilancio = F_DataBilancio()
        C_DataEsercizio = F_DataEsercizio()


        ' Each supplied id follows the same pattern: copy into the C_ counterpart and raise
        ' Ripeti. There is no Else here, so C_Conto keeps the value left by FormClosed, which is
        ' 0.
        If IsNt(Id_conto) = False Then
            C_Conto = Id_conto
            Ripeti = True
        End If

        If IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
            Ripeti = True
        End If

        If IsNt(Id_Fornitore) = False Then
            C_Fornitore = Id_Fornitore
            Ripeti = True
        End If

        If IsNt(Id_SedeAmm) = False Then
            C_SedeAmm = Id_SedeAmm
            Ripeti = True
        End If

        If IsNt(Id_SedeCompetenza) = False Then
            C_SedeComp = Id_SedeCompetenza
            Ripeti = True

        End If


        If IsNt(Id_Valuta) = False Then
            C_Valuta = Id_Valuta
            Ripeti = True
        End If

        ' C_Badge is what CaricaIdFornitori uses to find a contact when no supplier id is given.
        If IsNt(N_Badge) = False Then
            C_Badge = N_Badge
            Ripeti = True
        End If

        If IsNt(Id_gruppoMastro) = False Then
            C_gruppoMastro = Id_gruppoMastro
            Ripeti = True
        End If

        DataGrid2.Visible = False


        ' Must follow the copies above, because CaricaIdFornitori reads C_Fornitore and C_Badge to
        ' preset the contact text.
        CaricaPConti()
        CaricaIdFornitori()


        sql = "SELECT  TitoloBreve,ID From progetti ORDER BY TitoloBreve"
        CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")


        ' The EXISTS clause limits each sede combo to sedi referenced by the matching
        ' partitadoppia column: idsede here, idsedeamm and idsedecompetenza in the next two.
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsede from partitadoppia where idsede = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSede, sql, "Città", "IdSede")


        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsedeamm from partitadoppia where idsedeamm = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSedeAmm, sql, "Città", "IdSede")


        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsedecompetenza from partitadoppia where idsedecompetenza = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSedeComp, sql, "Città", "IdSede")


        sql = "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe"
        CaricaCB1(DcTipo1, sql, "TipoAnagrafe", "IdTipoAnagrafica")

        ' The left join keeps currency ids that have no valute row, showing a null description,
        ' and GROUP BY collapses the many movements per currency into one entry.
        sql = " SELECT  " & NomeContabilità & " .IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  left JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = " & NomeContabilità & " .IdValuta"
        sql = sql & vbCrLf & " GROUP BY " & NomeContabilità & " .IdValuta, valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY valute.Descrizione"
        CaricaCB1(DCValute, sql, "Descrizione", "IdValuta")

        On Error Resume Next

        ' Lists CEE reclassification codes reachable through GruppiCoge from at least one ledger
        ' row; the inner joins drop unused codes and GROUP BY removes duplicates from repeated
        ' movements.
        TblInput = " select "

        TblInput = TblInput & "  GruppiCogeRiclCee.IdAutonumber as ID "
        TblInput = TblInput & ", GruppiCogeRiclCee.idcodice +' ' +  GruppiCogeRiclCee.conto as conto "


        TblInput = TblInput & " FROM "

        TblInput = TblInput & " GruppiCogeRiclCee "
        TblInput = TblInput & "  INNER JOIN   GruppiCoge ON GruppiCogeRiclCee.IDMacroContiCoge = GruppiCoge.IDMacro "
        TblInput = TblInput & "  INNER JOIN   partitadoppia ON GruppiCoge.IDGruppo = partitadoppia.idgruppo"
        TblInput = TblInput & "  GROUP BY "

        TblInput = TblInput & "  GruppiCogeRiclCee.IdAutonumber "
        TblInput = TblInput & ", GruppiCogeRiclCee.idcodice +' ' +  GruppiCogeRiclCee.conto "

        TblInput = TblInput & " ORDER BY "

        TblInput = TblInput & "  idcodice +' ' +  conto "
        CaricaCB1(DataComboCee, TblInput, "conto", "Id")
        ' Cleared so the combo starts with no code chosen.
        DataComboCee.Text = ""


        ' Only balance areas with ids 1 to 5 are offered.
        CaricaCB1(DcAreaBil, "Select IdAreaBil, descrizione from AreeBilanci where IdAreaBil between 1 and 5 order by IdAreaBil", "Descrizione", "IdAreaBil")


    End Sub

    ''' <summary>
    ''' Clears the caller-supplied Id_ values and their C_ copies so the next opening does not
    ''' inherit this session's filter; Load repeats the copy from whatever Id_ values are set then.
    ''' </summary>
    Private Sub MovimentiFiltri_Pd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Id_conto = 0
        Id_SedeCompetenza = 0
        Id_Progetto = 0
        Id_Fornitore = 0
        N_Badge = Nothing

        C_SedeCompetenza = 0
        Id_SedeAmm = 0
        Id_Valuta = 0

        C_Conto = 0
        C_SedeCompetenza = 0
        C_SedeAmm = 0
        C_Valuta = 0
        C_gruppoMastro = 0
        ' Restored to the ledger table name Load also uses.
        NomeContabilità = "Partitadoppia"

        Back_Form()

    End Sub

    ''' <summary>
    ''' Activated fires every time the form regains focus; resetting Ripeti first makes the
    ''' preselected filter run only once per opening.
    ''' </summary>
    Private Sub MovimentiFiltri_Pd_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Ripeti = True Then
            Ripeti = False

            C_ChiusuraP = Id_contoChiusuraP()
            C_ChiusuraE = Id_contoChiusuraE()

            ' If the budget report form is open, its date range is copied, saldi mode is turned
            ' off and Check2 follows its Option50.
            If IsLd("Gestione_BudgetReportAndSAL") Then

                DataInizio.Text = Gestione_BudgetReportAndSAL.DataInizio.Text
                DataFine.Text = Gestione_BudgetReportAndSAL.DataFine.Text
                Check13.CheckState = CheckState.Unchecked
                CheckBox2.CheckState = CheckState.Checked
                Check2.CheckState = CheckState.Unchecked
                If Gestione_BudgetReportAndSAL.Option50.Checked = True Then
                    Check2.CheckState = CheckState.Checked
                End If

            End If

            ' Runs after the block above, so when both report forms are open this one's dates and
            ' Option50 win.
            If IsLd("Gestione_BudgetReportAndSALExtra") Then

                DataInizio.Text = Gestione_BudgetReportAndSALExtra.DataInizio.Text
                DataFine.Text = Gestione_BudgetReportAndSALExtra.DataFine.Text
                Check13.CheckState = CheckState.Unchecked
                CheckBox2.CheckState = CheckState.Checked
                Check2.CheckState = CheckState.Unchecked
                If Gestione_BudgetReportAndSALExtra.Option50.Checked = True Then
                    Check2.CheckState = CheckState.Checked
                End If

            End If

            VisualizzaFiltri()

            ' The partners path unchecks the listed error checks, shows only DataGrid1 and runs
            ' RidimensionaErr with the form disabled; Exit Sub skips the mode choice below.
            If CheckPartners.CheckState = CheckState.Checked Then
                Cursor = Cursors.Hand
                Enabled = False
                CheckErrT.CheckState = CheckState.Unchecked
                CheckErr1.CheckState = CheckState.Unchecked
                CheckErr2.CheckState = CheckState.Unchecked
                CheckErr3.CheckState = CheckState.Unchecked
                CheckErr4.CheckState = CheckState.Unchecked
                CheckErr5.CheckState = CheckState.Unchecked
                CheckErr6.CheckState = CheckState.Unchecked
                CheckErr7.CheckState = CheckState.Unchecked
                CheckErr8.CheckState = CheckState.Unchecked
                CheckErr9.CheckState = CheckState.Unchecked
                CheckErr10.CheckState = CheckState.Unchecked
                DataGrid1.Visible = True
                DataGrid2.Visible = False
                DataGridAICS.Visible = False
                DataGrid3.Visible = False

                DataGridAC.Visible = False

                RidimensionaErr()
                Cursor = Cursors.Default
                Enabled = True
                Exit Sub
            End If

            ' Modes are tried in a fixed order (saldi, AICS, any error check, then the plain list)
            ' and only the first match runs; with Check13 and CheckErr1 both checked only
            ' RidimensionaSaldi is called.
            If Check13.CheckState = CheckState.Checked Then

                RidimensionaSaldi()

            ElseIf CheckAICS.CheckState = CheckState.Checked Then
                RidimensionaAICS()
            ElseIf CheckErrT.CheckState = CheckState.Checked _
                    Or CheckErr1.CheckState = CheckState.Checked _
                    Or CheckErr2.CheckState = CheckState.Checked _
                    Or CheckErr3.CheckState = CheckState.Checked _
                    Or CheckErr4.CheckState = CheckState.Checked _
                    Or CheckErr5.CheckState = CheckState.Checked _
                    Or CheckErr6.CheckState = CheckState.Checked _
                    Or CheckErr7.CheckState = CheckState.Checked _
                    Or CheckErr8.CheckState = CheckState.Checked _
                    Or CheckErr9.CheckState = CheckState.Checked _
                    Or CheckErr11.CheckState = CheckState.Checked _
                    Or CheckErr10.CheckState = CheckState.Checked Then

                RidimensionaErr()
            Else
                Ridimensiona()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same sizing formula as Load to all five grids, including the two Load leaves as
    ''' they are.
    ''' </summary>
    Private Sub MovimentiFiltri_Pd_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        Label21.Width = Me.Width

        ' BoundsSpecified leaves out Height, so the 0 passed for height is ignored and the label
        ' keeps its own height while stretching across the top.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Width = System.Math.Abs(Me.Width - 25 - DataGrid1.Left)
        DataGrid1.Height = System.Math.Abs(Me.Height - DataGrid1.Top - 50)
        DataGrid2.Width = System.Math.Abs(Me.Width - 25 - DataGrid2.Left)
        DataGrid2.Height = System.Math.Abs(Me.Height - DataGrid2.Top - 50)
        DataGrid3.Width = System.Math.Abs(Me.Width - 25 - DataGrid3.Left)
        DataGrid3.Height = System.Math.Abs(Me.Height - DataGrid3.Top - 50)
        DataGridAICS.Width = System.Math.Abs(Me.Width - 25 - DataGridAICS.Left)
        DataGridAICS.Height = System.Math.Abs(Me.Height - DataGridAICS.Top - 50)
        DataGridAC.Width = System.Math.Abs(Me.Width - 25 - DataGridAC.Left)
        DataGridAC.Height = System.Math.Abs(Me.Height - DataGridAC.Top - 50)

        ' Re-run after every resize.
        VisualizzaFiltri()

    End Sub
    ''' <summary>
    ''' Fills the account groups combo, skipping rows whose number1 is 0; RadioButton3 decides
    ''' whether budgetitem or Dettagli comes first in the shown text and in the sort.
    ''' </summary>
    Private Sub CaricaPConti()


        If RadioButton3.Checked = True Then

            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0  order by budgetitem +'  '+ Dettagli "


        Else

            sql = "Select idgruppo, Dettagli +'  '+ budgetitem as nomeconto from gruppicoge where not number1 =0  order by Dettagli +'  '+ budgetitem "

        End If

        CaricaCB1(DataConti, sql, "NomeConto", "IDGruppo")
    End Sub

    ''' <summary>
    ''' Fills the contacts combo and presets its text from C_Fornitore, or from C_Badge when no
    ''' supplier is set.
    ''' </summary>
    Private Sub CaricaIdFornitori()
        sql = "SELECT  "
        sql = sql & vbCrLf & " C.IdContatto, "
        ' Under SQL Server's default null concatenation a null Badge makes the whole expression
        ' null, so the CASE falls back to the company name alone.
        sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
        sql = sql & vbCrLf & " From contatti C "
        ' When a tipo anagrafica is selected, only contacts of that type are listed.
        If IsNt(C_tipo) = False Then
            sql = sql & vbCrLf & " where IdTipoAnagrafica =  " & C_tipo
        End If

        sql = sql & vbCrLf & " ORDER BY NomeSocietà "
        CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")


        ' Uses the same name-plus-badge text as the combo items, so the preset text matches an
        ' entry.
        DataContatti.Text = CaricaValore("contatti", "coalesce(nomesocietà +' '+Badge, nomesocietà)", "idcontatto", C_Fornitore)

        ' The badge lookup applies only when a badge was supplied and no supplier id was.
        If IsNt(C_Badge) = False And IsNt(C_Fornitore) = True Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the accounts combo for the current project; every branch excludes accounts whose
    ''' contoreport ends in ".0", and the radio buttons choose the project filter and display order.
    ''' </summary>
    Private Sub CaricaBItem()
        ' Gives C_Progetto a numeric value before it is spliced into the SQL text below.
        If IsNt(C_Progetto) = True Then
            C_Progetto = 0

        End If
        ' Lists accounts of project 10000001 together with those of the selected project, if any,
        ' with the name first.
        If RadioButton2.Checked Then


            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "

            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "


            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf RadioButton0.Checked Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql = sql & vbCrLf & " 10000001"

            Else
                sql = sql & C_Progetto
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf RadioButton1.Checked Then

            ' Same single-project filter as above, but with the account name shown and sorted
            ' first.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql = sql & vbCrLf & " 10000001"

            Else
                sql = sql & C_Progetto
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else

            ' Fallback when no radio button is checked: always includes project 10000001 and
            ' appends the selected project when the condition holds.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "

            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "

            If IsNt(C_Progetto) = False Or C_Progetto = 10000001 Then

                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If


        ' Fills the combo and refreshes the filter display to reflect the new list.
        CaricaCB1(DataBItem, sql, "NomeConto", "Idconto")
        VisualizzaFiltri()

    End Sub


End Class
