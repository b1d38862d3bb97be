' Drives the data-entry form over the Partitadoppia table and its editable grid, DataGrid2. On
' show, it resets the shared PD_ and TPxDone state, loads the lookup combos and calls the I_PD_Adj
' helpers to prepare a new entry. Grid clicks open editing only for listed columns, and
' CellBeginEdit stores the row position and the cell's prior value in shared fields. Command4
' cleans and rounds the amounts before closing, and closing always normalizes null and -1 flag
' columns.
#Region "Imports"
Imports System.Threading.Thread
Imports System.Data.SqlClient
#End Region

Partial Class I_PD
    Inherits System.Windows.Forms.Form

    Private Sub I_PD_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Any error in the load sequence is skipped and the next step still runs, so a failing
        ' query can leave a combo empty without stopping the form.
        On Error Resume Next

        ApriDbSede.Stringa = ModuleTraduzioni.Id_LinguaClient

        I_PD_Adj.TraduciFormI_PD()
        IdSedeGlobal()
        '------------------------------------------------Load
        'Inizializzazione Partita Doppia
        On Error Resume Next
        PD_Val = 0
        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Contatto = 0
        ' The administrative site follows the global site only when the global id is above 1; for
        ' example, 3 gives PD_SedeAmm = 3, while 0 or 1 leaves it 0.
        If Id_SedeGlobale > 1 = True Then
            PD_SedeAmm = Id_SedeGlobale
        End If

        RipetiBpl = False
        PD_ContoBanca = 0

        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label1.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If
        ' When both badges are set, P_BadgeOri wins because it is assigned second.
        If IsNt(P_Badge) = False Then
            N_Badge = P_Badge
        End If
        If IsNt(P_BadgeOri) = False Then
            N_Badge = P_BadgeOri
        End If


        On Error Resume Next
        If VariabiliComuni.ScadenziarioYN = True Then
            ScdCheck1.CheckState = CheckState.Checked
        Else
            ScdCheck1.CheckState = CheckState.Unchecked
        End If

        If Identificasede.V_vellalor = True Then
            NrRes.Visible = False
            Label17.Visible = False
            Quantita.Visible = False
            Label33.Visible = False
        End If

        ' These per-tab flags start at zero each time the form is shown, so state from an earlier
        ' session does not carry over.
        TP10Done = 0
        TP5Done = 0
        TP1Done = 0
        TP8Done = 0
        TP20Done = 0
        TP6Done = 0
        TP9Done = 0
        TP12Done = 0
        TP11Done = 0
        TP7Done = 0
        TP17Done = 0
        TP3Done = 0
        TP4Done = 0
        Ripeti = 0

        ' Dates are filled only when blank, so a value already set before showing is kept.
        If IsNt(Data.Text) = True Then
            Data.Text = Today
        End If

        If IsNt(Data_report.Text) = True Then
            Data_report.Text = Today
        End If

        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"

        CmdClean5.Visible = False

        ' Closed contacts are excluded, and each one shows its company name and badge joined by a
        ' space; projects count as open when Chiuso is 0 or null.
        CaricaCB2(DcContatti, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB2(DcProgetto, "SELECT ID,TitoloBreve FROM progetti where chiuso =0 or Chiuso IS NULL ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB2(ComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB2(ComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCBValute2(DcValute)
        I_PD_Adj.SvuotaValori()

        I_PD_Adj.Inizializza()

        ' This runs after the combos and helper values are ready, and Frame2 stays disabled until
        ' later code enables it.
        Prepara_inserimento()

        Frame2.Enabled = False
        Dare.Text = "0,00"
        avere.Text = "0,00"

        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label1.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If

        On Error Resume Next
        CmdClean5.Visible = True
        Check3.CheckState = CheckState.Unchecked
        DcProgetto.Focus()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub I_PD_FormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Null flags become 0 so later filters on these columns see only explicit values.
        sql = "Update Partitadoppia set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set ReportLocked = 0 where ReportLocked IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        ' This runs after the null pass, so a definito that was null becomes 0 and one stored as
        ' -1 becomes 1.
        sql = "Update Partitadoppia set definito = 1 where definito = -1"
        cn.Execute(sql)

        Back_Form()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        ' Without insert rights the fund form is never opened and this form stays visible.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            LoadForm("I_Pd_Fondi", True)
            Me.Hide()

        End If
    End Sub

    Private Sub Command4_Click(eventSender As Object, eventArgs As System.EventArgs) Handles Command4.Click
        On Error Resume Next
        PD_SedeCom = 0
        Id_Fornitore = 0
        ' An open Partitario form is closed first, and the supplier and site of competence are
        ' reset for the next use.
        If IsLd("Partitario") Then
            Partitario.Close()
        End If
        E_UpdateDataFattura()

        ' Only transactions dated after Id_DataBilancio are touched; null amounts become 0 before
        ' rounding so the rounding updates work on numbers.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null and DataTransazione > " & StringaData(Id_DataBilancio))
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null and DataTransazione > " & StringaData(Id_DataBilancio))
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null and DataTransazione > " & StringaData(Id_DataBilancio))
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null and DataTransazione > " & StringaData(Id_DataBilancio))

        ' Amounts are rounded to two decimals, for example 10.456 becomes 10.46.
        cn.Execute("update partitadoppia Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))

        ' Closing fires I_PD_FormClosed, which adds the flag normalization and Back_Form after
        ' this cleanup.
        Me.Close()
    End Sub

    Private Sub DataGrid2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        'IMPOSTAZIONE COLONNA EDITABILE
        On Error Resume Next

        If IsNt(DataGrid2) = True Then
            Exit Sub
        End If

        If IsNt(DataGrid2.Rows.Count) = True Then
            Exit Sub
        End If

        ' Only the listed amount, reference, date and description columns enter edit mode;
        ' "budgetitem" matches but does nothing, and every other column leaves the click without
        ' effect.
        Select Case DataGrid2.Columns(e.ColumnIndex).Name
            Case "budgetitem"
            Case "NomeConto"
                Exit Sub

            Case "idContatto "
                Exit Sub

            Case "idsedecompetenza"
                Exit Sub

            Case "idconto", "IdValuta", "idprogetto", "idProgettoRendiconto"
                Exit Sub


            Case "Idprogettoadmin", "Badge "
                Exit Sub


            Case "Description"
                DataGrid2.BeginEdit(True)
            Case "Ref_Nr", "NrPr", "Quantita"
                DataGrid2.BeginEdit(True)
            Case "ImportoDepositi"
                DataGrid2.BeginEdit(True)
            Case "ImportoPrelievi"
                DataGrid2.BeginEdit(True)
            Case "euroDepositi"
                DataGrid2.BeginEdit(True)
            Case "euroPrelievi"
                DataGrid2.BeginEdit(True)
            Case "DataReport"
                DataGrid2.BeginEdit(True)

            Case "numerofatturaacquisto"
                DataGrid2.BeginEdit(True)

            Case "datafattura"
                DataGrid2.BeginEdit(True)


            Case "NrRes"
                DataGrid2.BeginEdit(True)

            Case "Definito"
                ' A nonzero cell value checks Check3, and zero leaves it unchecked.
                Dim q1 As Integer = ControllaCheckCell(DataGrid2, e.ColumnIndex)
                Check3.CheckState = CheckState.Unchecked
                If q1 <> 0 Then
                    Check3.CheckState = CheckState.Checked
                End If
                ' The update has no filter, so every row of the per-machine TempLgg table takes
                ' the clicked value, and the grid is then resized.
                sql = "update TempLgg" & NomePc & " set Definito= " & q1
                cn.Execute(sql)
                On Error Resume Next
                I_PD_Adj.RidimensionaBasePD(DataGrid2)

            Case Else
                Exit Sub
        End Select

    End Sub

    Private Sub DataGrid2_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        ' The scroll start and current row index go into shared fields before any check, so they
        ' are recorded even for rows without idTransazione.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index
        ' New rows with no idTransazione keep the previous SalvaValore.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) = True Then
            Exit Sub
        End If
        Dim nomecol As String = DataGrid2.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' The cell's value before editing is kept in SalvaValore for the edit handlers to use.
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(nomecol).Value

    End Sub
End Class
