' Runs part of a data-entry form for percipienti records. Keyboard and selection events lead the
' user through dates, project, sede, cost item and the Irpef account and amount. Focus moves in a
' fixed order, and a field cannot be entered until the earlier ones are filled. The Irpef entry is
' staged in a per-machine work table, PercipientiIrpef followed by ApriDbSede.NomePc.
' CaricaIrpefTemp rebuilds it with one zero row, SalvataggioIrpefTemp overwrites that row when an
' account or amount is confirmed, and MemorizzaIrpef copies rows that have an account into the
' shared PercipientiIrpef table under memorizzaId. Choices are held in shared variables such as
' C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm, Cd_conto and ArrContoIrpef, which the
' handlers read and set.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlTypes

Partial Friend Class PercipientiInserimento_14
    Inherits System.Windows.Forms.Form

    Public WithEvents Description As System.Windows.Forms.TextBox
    ''' <summary>
    ''' NrPr is where focus lands once the sede fields are settled, from the ComboSede and
    ''' ComboSedeAmm handlers.
    ''' </summary>
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label

    ''' <summary>
    ''' Resets the Irpef account and amount, then drops and recreates the work table and seeds it
    ''' with one all-zero row. Errors are ignored, so dropping a table that does not exist yet does
    ''' not stop the create. The table is new and uses IDENTITY(1,1), so the seed row gets
    ''' IdAutonumber 1, which is the row SalvataggioIrpefTemp opens and overwrites.
    ''' </summary>
    Private Sub CaricaIrpefTemp() ' Carica il vettore percipienti - irpef
        ' DETRAZIONI
        On Error Resume Next
        ArrContoIrpef = 0
        ImpIrpef.Text = FormatNumber(0, 2)
        ' The loop runs once (0 To 0) and only repeats the reset above.
        For VariabiliComuni.i = 0 To 0
            'modulo 14
            ArrContoIrpef = 0
        Next VariabiliComuni.i
        On Error Resume Next
        VariabiliComuni.sql = "drop TABLE PercipientiIrpef" & ApriDbSede.NomePc
        Call EseguiSqlComm(VariabiliComuni.sql)
        VariabiliComuni.sql = "CREATE TABLE PercipientiIrpef" & ApriDbSede.NomePc & ""
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IdPercipienti int NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idConto int not NULL default 0,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  NumeroTransazione int NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  idSede int NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Comodoautonumbersede int  NULL,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idsedelocale int  NULL "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ) "
        Call EseguiSqlComm(VariabiliComuni.sql)
        VariabiliComuni.i = -1

        rrcd1.Open("select * from PercipientiIrpef" & ApriDbSede.NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The loop makes one pass, so exactly one seed row is inserted, and NumeroTransazione and
        ' idSede are left NULL.
        For VariabiliComuni.i = 0 To 0
            rrcd1.AddNew()
            rrcd1.Fields("IdPercipienti").Value = 0
            rrcd1.Fields("idconto").Value = 0
            rrcd1.Fields("ImportoDare").Value = 0
            rrcd1.Fields("ImportoAvere").Value = 0
            rrcd1.Fields("ComodoAutoNumberSede").Value = 0
            rrcd1.Fields("idsedelocale").Value = 0
            rrcd1.Update()
        Next VariabiliComuni.i
        rrcd1.Close()

    End Sub
	''' <summary>
	''' Copies each staged row with idconto &gt; 0 into the shared PercipientiIrpef table, which has
	''' no PC suffix. Each copy is tagged with memorizzaId and gets zero for NumeroTransazione and
	''' idSede. The filter excludes the seed row while its idconto is still 0, so nothing is copied
	''' until an account has been saved.
	''' </summary>
	Private Sub MemorizzaIrpef()
        ' FORMATO TRADIZIONALE

        rrcd0.Open("select * from PercipientiIrpef" & ApriDbSede.NomePc & " where  idconto >0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        TblInput = "Select * from PercipientiIrpef where idautonumber=0 order by idautonumber"

        While Not rrcd0.EOF
            ' The lookup targets IdAutonumber 0; when it returns no row, AddNew appends one, so
            ' each source row becomes a new record.
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IdPercipienti").Value = memorizzaId
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
            rrcd1.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
            rrcd1.Fields("numerotransazione").Value = 0
            rrcd1.Fields("idsede").Value = 0
            rrcd1.Update()
            rrcd0.MoveNext()
        End While
        ' rrcd1 is open only if the loop ran at least once, hence the state check before closing.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
        rrcd0.Close()
        ' These updates run on the whole shared table, not just the rows written above, and turn
        ' any NULL amounts into 0.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Writes ArrContoIrpef and the amount in ImpIrpef into row 1 of the work table, adding the row
    ''' if it is missing. The DcRitenuta handlers call it, so the staged row follows the last
    ''' confirmed account.
    ''' </summary>
    Private Sub SalvataggioIrpefTemp()
        On Error Resume Next

        TblInput = "select * from PercipientiIrpef" & ApriDbSede.NomePc & " where idautonumber = 1"

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If
        rrcd1.Fields("idconto").Value = ArrContoIrpef
        rrcd1.Fields("ImportoAvere").Value = 0
        rrcd1.Fields("ImportoDare").Value = 0
        ' Adding 0 turns the text into a number (Option Strict Off), and the sign picks the
        ' column. "150,00" is above zero, so it goes to ImportoAvere with ImportoDare 0. "0,00" or
        ' "-20,00" falls to Case Else and goes to ImportoDare.
        Select Case ImpIrpef.Text + 0
            Case Is > 0
                rrcd1.Fields("ImportoDare").Value = 0
                rrcd1.Fields("ImportoAvere").Value = ImpIrpef.Text
            Case Else
                rrcd1.Fields("ImportoDare").Value = ImpIrpef.Text
                rrcd1.Fields("ImportoAvere").Value = 0
        End Select

        rrcd1.Update()
        rrcd1.Close()

    End Sub
    ''' <summary>
    ''' Checks DataPercipienti and leaves the result in Errore_Dati, which starts True so that an
    ''' empty date counts as an error. The two ControllaDate checks block: they show a message, send
    ''' focus back to the offending field and set the flag. The final project-validity check only
    ''' warns and leaves Errore_Dati False.
    ''' </summary>
    Private Sub Controlla_data()
        Errore_Dati = True
        If IsNt(DataPercipienti.Text) Then
            Exit Sub
        End If
        Errore_Dati = False
        ' Passing the same date as both bounds checks that single date; the next call checks the
        ' span up to DataReport.
        If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataPercipienti.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataPercipienti.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataReport.Focus()
            Errore_Dati = True
            Exit Sub
        End If

        If Not DataValiditaProgetto(CDate(DataPercipienti.Text), C_ProgettoRendiconto) Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If

    End Sub


    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        ' Unchecking clears the rate to zero; checking leaves the rate as it is.
        If Check1.CheckState <> CheckState.Checked Then
            AliquotaIrpef.Text = "0,00"
        End If
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Totale_Percipienti()
        DataPercipienti.Focus()

    End Sub


    Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) acts like a selection change: totals are recomputed and focus moves to the
        ' date.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Totale_Percipienti()
            DataPercipienti.Focus()
        End If
    End Sub


    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter

        ' The project field cannot be entered until both dates are filled; focus goes back to the
        ' first empty one.
        If IsNt(DataPercipienti.Text) Then
            DataPercipienti.Focus()
            Exit Sub
        End If
        If IsNt(DataReport.Text) Then
            DataReport.Focus()
            Exit Sub
        End If
        With DcProgetto
            .Select(0, Len(DcProgetto.Text))
        End With
    End Sub

    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' Delete clears the chosen project. F8 loads open projects whose short title contains the
        ' typed text, and F9 loads all projects, closed ones included. Shift = 0 means Shift is
        ' not held.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            C_ProgettoRendiconto = 0
        End If
        ' ricerca: Chiave tasto F8  
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' The base query has no where clause, so this always takes the Else branch and appends
            ' " where ".
            If InStr(1, sql, "where") <> 0 Then
                sql = sql + vbCrLf + " and "
            Else
                sql = sql + vbCrLf + " where "
            End If

            sql = sql + vbCrLf + " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql + vbCrLf + "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            On Error Resume Next
            ' Reloading the list can change the text, so the title of the current
            ' C_ProgettoRendiconto is put back; errors here are ignored.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' tutti
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            sql = sql + vbCrLf + "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "titolobreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub


    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        ' The currency is loaded only once a project is set.
        If Not IsNt(C_ProgettoRendiconto) Then
            Carica_Valuta()
        End If
    End Sub

  
    Private Sub DcRitenuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcRitenuta.Enter

        With DcRitenuta
            .Select(0, Len(DcRitenuta.Text))
        End With
    End Sub
    Private Sub DcRitenuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcRitenuta.SelectionChangeCommitted

        If DcRitenuta.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The committed item's value becomes the Irpef account, the staged row is saved at once
        ' and focus moves to the amount.
        ArrContoIrpef = DcRitenuta.SelectedValue
        DcRitenuta.Text = DcRitenuta.GetItemText(DcRitenuta.SelectedItem)

        SalvataggioIrpefTemp()
        ImpIrpef.Focus()

    End Sub
    Private Sub DcRitenuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcRitenuta.KeyPress
        ' Only Enter (13) or Tab (9) confirm.
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then
            Exit Sub
        End If

        ' With an account, the row is saved and focus goes to the amount. Without one, the amount
        ' is forced to 0,00, the row is saved with the empty account, and the amount field is
        ' skipped in favour of Command2.
        If Not IsNt(ArrContoIrpef) Then
            e.Handled = True
            SalvataggioIrpefTemp()
            ImpIrpef.Focus()

        Else
            e.Handled = True
            ImpIrpef.Text = "0,00"

            SalvataggioIrpefTemp()
            Command2.Focus()
        End If
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Errors from Ridimensiona_dettaglio are ignored, so the text is still selected.
        On Error Resume Next
        Ridimensiona_dettaglio()
        With DCBItem
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Combo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
        ' With no contact chosen, focus is redirected to DataCombo1, but the select-all below
        ' still runs on Combo1.
        If C_Contatto = 0 Then
            DataCombo1.Focus()
        End If


        With Combo1
            .Select(0, Len(Combo1.Text))
        End With
    End Sub


    Private Sub Combo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Leave
        If C_Contatto > 0 Then
            DataPercipienti.Focus()
        End If
    End Sub
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Restores the normal window colour, replacing the red set when the Tab project check
        ' fails.
        DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        Cd_conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        ' The linked account for the chosen item goes into C_spese before Eurodepositi is opened
        ' for input.
        C_spese = Conto_Collegato(Cd_conto)
        Eurodepositi.Enabled = True
        Eurodepositi.Focus()
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress


        ' Tab runs the project check on the staged data. If Controlla_progetti_PercipientiTmp
        ' fails, the field turns red and keeps focus; otherwise focus moves to DcRitenuta. Enter,
        ' handled below, moves on to Eurodepositi only when an item has been chosen.
        If Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not Controlla_progetti_PercipientiTmp(C_ProgettoRendiconto) Then
                MsgBox(S_WarnCambiaBLinesPerProg)
                On Error Resume Next
                Ridimensiona_dettaglio()
                DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                DCBItem.Enabled = True
                DCBItem.Focus()
            Else
                DcRitenuta.Focus()
            End If
            Exit Sub
        End If
        If Asc(e.KeyChar) <> 13 Then
            Exit Sub
        End If
        e.Handled = True
        If Not IsNt(Cd_conto) Then
            C_spese = Conto_Collegato(Cd_conto)
            If Not IsNt(Cd_conto) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            End If
        End If
    End Sub
    Private Sub DCBItem_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles DCBItem.PreviewKeyDown
        ' Tab is treated as an input key here so that KeyPress receives it and runs the project check.
        If e.KeyData = System.Windows.Forms.Keys.Tab Then
            e.IsInputKey = True
        End If
    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        ' A sede cannot be entered without a project.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Projects with an id above 10000001 carry their own sede. It is read from the project,
        ' shown with a tint, the combo is disabled and focus jumps ahead. For other projects the
        ' sede comes from the contact's idsede, or from Id_SedeGlobale when that is empty.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ' Clearing C_SedeAmm keeps a value from an earlier choice from carrying over into the
            ' default below.
            C_SedeAmm = 0
            If Not IsNt(C_SedeCompetenza) Then
                If IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                ComboSede.Enabled = False
                ' UsaSedeAmm decides whether the administrative sede is asked for or focus skips
                ' straight to NrPr.
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    NrPr.Focus()
                End If
            End If

        Else

            If Not IsNt(C_Contatto) Then
                rrcd0.Open("select idsede from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not IsNt(rrcd0.Fields("idsede").Value) Then
                    C_SedeCompetenza = rrcd0.Fields("idsede").Value
                Else
                    C_SedeCompetenza = Id_SedeGlobale
                End If
                rrcd0.Close()
                If Not IsNt(C_SedeCompetenza) Then
                    If IsNt(C_SedeAmm) Then
                        C_SedeAmm = C_SedeCompetenza
                        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    End If
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                End If

            End If

        End If
        With ComboSede
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted

        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' Stores the chosen sede and runs Prepara_inserimento. The administrative sede defaults to
        ' this sede when none is set, and its city is then shown.
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        Prepara_inserimento()
        If Not IsNt(C_SedeCompetenza) Then
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeCompetenza
            End If
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            NrPr.Focus()
        End If

    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        ' Focus moves on only when C_SedeCompetenza is set; otherwise the key is consumed and
        ' focus stays.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Prepara_inserimento()

            If Not IsNt(C_SedeCompetenza) Then
                If IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                End If
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    NrPr.Focus()
                End If

            End If
        End If

    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then
            NrPr.Focus()
        End If
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Uses the same project guard as ComboSede_Enter. The administrative sede defaults to the
        ' competence sede before its city is shown and selected.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If Not IsNt(C_SedeCompetenza) Then
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeCompetenza
            End If
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        ' Enter or Tab moves on to NrPr only once an administrative sede is set.
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then
            Exit Sub
        End If

        e.Handled = True

        If Not IsNt(C_SedeAmm) Then
            NrPr.Focus()
        End If

    End Sub
End Class
