Option Strict Off
Option Explicit On

Imports Syvabex.ModuliUniversali

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        C_ProgettoRendiconto = C_Progetto
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Me.Cursor = Cursors.Default
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            End If
            If IsNothing.IsNt(C_Valuta) Then
                C_Valuta = 1001
            End If
            sql = "Select id, descrizione from valute order by descrizione"
            CaricaCB(DataCombo3, sql, "descrizione", "id")
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            Me.Cursor = Cursors.Default
        End If
        ComboSede.Focus()
        Exit Sub
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                Me.Cursor = Cursors.Default
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_SedeCompetenza) Then
                    If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                End If
                If IsNothing.IsNt(C_Valuta) Then
                    C_Valuta = 1001
                End If
                sql = "Select id, descrizione from valute order by descrizione"
                CaricaCB(DataCombo3, sql, "descrizione", "id")
                DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                Me.Cursor = Cursors.Default
            End If
            ComboSede.Focus()
            Exit Sub
        End If

    End Sub
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        CaricaDcBitem()
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        Frame2.Enabled = True
        DataGrid2.Visible = True
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DataCombo2.Focus()
        End If
        Exit Sub

    End Sub

#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If C_ProgettoRendiconto > 10000001 Then
            Frame2.Enabled = True
            DataGrid2.Visible = True
            Me.Cursor = Cursors.Default
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DataCombo2.Focus()
            End If
        Else
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = Id_SedeGlobale
            End If
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNothing.IsNt(C_SedeAmm) Then
            DataCombo2.Focus()
        End If

    End Sub
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSedeAmm.Select(0, Len(Me.ComboSedeAmm.Text))
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If Not IsNothing.IsNt(C_SedeAmm) Then
                DataCombo2.Focus()
            End If
        End If

    End Sub
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim dt As String = Data.Text
            Formatta_data(dt, valida)
            If Not valida Then
                With Data
                    .Select(0, Len(.Text))
                End With
            Else
                Data.Text = dt
                If Not IsNothing.IsNt(Data_definitiva) And Not IsNothing.IsNt(Data.Text) Then
                    If Data_definitiva > CDate(Data.Text) Then
                        MsgBox("data Errata!!!!!")
                        Exit Sub
                    End If
                End If
                If Not IsNothing.IsNt(C_Progetto) Then
                    If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Data.Focus()
                        Exit Sub
                    End If
                End If
                If DcProgetto.Enabled Then
                    DcProgetto.Focus()
                Else
                    ComboSedeAmm.Focus()
                End If
            End If
        End If

    End Sub
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim gn, Errore As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dt As String
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            dt = Data_report.Text
            Formatta_data(dt, gn)
            If Not gn Then
                Data_report.Focus()
            Else
                Data_report.Text = dt

                If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_Progetto, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
                Errore = DataValiditaProgetto(CDate(Data_report.Text), C_Progetto)
                If Not Errore Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                End If

                Frame2.Enabled = True
                DataGrid2.Visible = True

                If tipoiva = "A" Or tipoiva = "AR" Then
                    NumeroFattura.Enabled = True
                    NumeroFattura.Focus()
                Else
                    DCIvaTrattamento.Focus()
                End If
            End If
        End If

    End Sub
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim Keycode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If Keycode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & ControlChars.CrLf & " IdContatto, "
            sql = sql & ControlChars.CrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & ControlChars.CrLf & " From contatti "
            sql = sql & ControlChars.CrLf & " where "
            sql = sql & ControlChars.CrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & ControlChars.CrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & ControlChars.CrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & ControlChars.CrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "NomeSocieta", "idcontatto")
            On Error Resume Next
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If Keycode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            Ripeti = True
            Me.Cursor = Cursors.AppStarting
            LoadForm("Anagrafica", True)
            Me.Cursor = Cursors.Default

        End If
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        On Error Resume Next
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
        ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        ComboBox1.Focus()
    End Sub
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNothing.IsNt(C_Contatto) Then
            On Error Resume Next
            DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
            C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
            ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        End If

        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNothing.IsNt(C_Contatto) Then
                C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
                ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
                ComboBox1.Focus()
            End If
        End If

    End Sub
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi del codice
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub

        C_Valuta = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        EseguiSqlComm("update TempLgg" & NomePc & " set idValuta = " & C_Valuta)
        If Not IsNothing.IsNt(C_Valuta) Then
            If C_Valuta = 1001 Then
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Eurodepositi.Enabled = True
                    Eurodepositi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                End If
            Else
                If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "A" Or tipoiva = "VR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                ElseIf C_traiva = 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoDepositi.Enabled = True
                    ImportoDepositi.Focus()
                ElseIf C_traiva > 1 And (tipoiva = "V" Or tipoiva = "AR") Then
                    ImportoPrelievi.Enabled = True
                    ImportoPrelievi.Focus()
                End If

            End If
        End If


    End Sub
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DataCombo3
            .Select(0, Len(.Text))
        End With

    End Sub

End Class
