Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Controls declared here with WithEvents; DcConto and DCBItem are filled by the load handler
    ''' below, DataPag, RitCassa and RitFisc are not touched in this part of the class.
    ''' </summary>
    Public WithEvents DataGrid6 As System.Windows.Forms.DataGridView
    Public WithEvents DataPag As System.Windows.Forms.TextBox
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents DcConto As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents RitCassa As System.Windows.Forms.TextBox
    Public WithEvents Label44 As System.Windows.Forms.Label
    Public WithEvents RitFisc As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fills every combo from the database before the user can interact, hides the administrative
    ''' site selector when UsaSedeAmm is False, and resets the six totals boxes to the text "0".
    ''' </summary>
    Private Sub ImportaFE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call TraduciFormImportaFE()

        If UsaSedeAmm() = False Then

            ComboSedeAmm.Visible = False
            Label1.Visible = False

        End If
        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"
        TImpPiede.Text = "0"
        TIvaPiede.Text = "0"
        L_BadgeCol = False
        Call IdSedeGlobal()

        ' Only projects whose Chiuso is 0 or NULL are listed, so both values count as open; the
        ' list shows TitoloBreve and returns Id as value.
        sql = "Select   ID"
        sql = sql & vbCrLf & ", titolobreve "
        sql = sql & vbCrLf & " FROM  Progetti "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (Chiuso =0 Or Chiuso Is NULL)"
        sql = sql & " ORDER BY "
        sql = sql & " TitoloBreve"

        Call CaricaCB(DCProgetti, sql, "TitoloBreve", "Id")

        ' Both site combos get the same list of sites sorted by city, showing Città and returning
        ' idsede.
        Call CaricaCB(ComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        Call CaricaCB(ComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")

        ' A contact is listed only when its anagrafica type points to an account with IdMastro =
        ' 2; the correlated EXISTS lists each contact once even if the joins would match it
        ' several times. The shown text is the company name followed by Badge.
        sql = "Select  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " FROM contatti "
        sql = sql & vbCrLf & " Where  Exists ( SELECT  C.IdContatto FROM    contatti C "
        sql = sql & vbCrLf & "                      INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                      INNER JOIN conti CO ON T.IDConto = CO.IdConto"
        sql = sql & vbCrLf & "                      WHERE (CO.IdMastro = 2)"
        sql = sql & vbCrLf & "                      AND (C.IdContatto = Contatti.IdContatto)"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

        Call CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")

        'ELENCO CONTI
        If nome_azienda Like "*ipsia*" = True Then
            sql = "Select  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " idTipoanagrafica = 42 "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
        Else

            sql = "Select  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " WHERE Exists ( SELECT  C.IdContatto FROM    contatti C "
            sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
            sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
            sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")

        End If



        'ELENCO ITEMS
        '      voci di costo FE
        sql = "SELECT "
        sql = sql & vbCrLf & " IDConto"
        If Option10.Checked = True Then
            sql = sql & vbCrLf & "  , ContoReport  + ' ' + NomeConto "
        Else
            sql = sql & vbCrLf & "  , NomeConto + ' ' + ContoReport "
        End If
        sql = sql & vbCrLf & " as NomeConto "
        sql = sql & vbCrLf & " FROM  Conti  "
        sql = sql & vbCrLf & " where "
        ' In LIKE, % matches any text, so any group of the form C.IV.something.1 qualifies; the
        ' extra OR branch below adds accounts only under the same company-name match used above.
        sql = sql & vbCrLf & " (IdProgetto = 10000001 and Idmastro = 3 and idGruppi like 'C.IV.%.1')"
        If nome_azienda Like "*ipsia*" = True Then
            sql = sql & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 2 and idGruppi like 'D.VI.I.1')"
        End If
        sql = sql & vbCrLf & " ORDER by "
        If Option10.Checked = True Then
            sql = sql & vbCrLf & " ContoReport  + ' ' + NomeConto "
        Else
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport "
        End If


        Call CaricaCB(DCBItem, sql, "NomeConto", "IDConto")

        'tipo pagamento
        Call CaricaCondiPagamento()


        ' Leaves before the Errore label so normal flow never reaches Resume Next.
        Exit Sub
Errore:
        Resume Next
    End Sub
    Private Sub ImportaFE_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Selecting all text on entry lets typing replace the current project name.
    ''' </summary>
    Private Sub DCProgetti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetti.Enter
        With DCProgetti
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (character 13) or Tab (character 9) moves focus on once a project is set. A project id
    ''' above 10000001 skips ComboSede, since its site is derived from the project. With 10000001
    ''' itself the test fails and focus goes to ComboSede.
    ''' </summary>
    Private Sub DCProgetti_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetti.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_ProgettoR) Then
                If C_ProgettoR > 10000001 Then
                    If UsaSedeAmm() = True Then
                        ComboSedeAmm.Focus()
                    Else
                        Data.Focus()
                    End If
                Else
                    ComboSede.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the current project, derives the competence site from it via Sede_progetto, and
    ''' defaults the administrative site to Id_SedeGlobale when none is set yet. It then shows both
    ''' site names and moves focus with the same rule as the KeyPress handler.
    ''' </summary>
    Private Sub DCProgetti_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCProgetti.SelectionChangeCommitted
        If DCProgetti.SelectedValue Is Nothing Then Exit Sub

        C_ProgettoR = DCProgetti.SelectedValue
        DCProgetti.Text = DCProgetti.GetItemText(DCProgetti.SelectedItem)
        C_SedeComp = Sede_progetto(C_ProgettoR)

        If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
        If C_ProgettoR > 10000001 Then
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else
            ComboSede.Focus()
        End If


    End Sub
    ''' <summary>
    ''' Leaving the project combo writes the chosen project and both sites onto each row of the
    ''' temporary table FE_Temp plus NomePc whose ImponibileImporto+Imposta is neither zero nor
    ''' NULL. A row with 100 and -100 sums to 0 and is left alone. If either column is NULL the SQL
    ''' sum is NULL, so that row is skipped too. Under On Error Resume Next a failing statement is
    ''' skipped and the loop carries on. RidimensionaPiede runs even when no project is set.
    ''' </summary>
    Private Sub DCProgetti_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCProgetti.Leave

        If Not IsNt(C_ProgettoR) Then

            On Error Resume Next

            Dim rs As ADODB.Recordset
            rs = rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (ImponibileImporto+Imposta <> 0) and not (ImponibileImporto+Imposta IS NULL) order by ID"

            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until rs.EOF

                rs("IdProgettorendiconto").Value = C_ProgettoR
                rs("IdSedeComp").Value = C_SedeComp
                rs("IdSedeAmm").Value = C_SedeAmm

                rs.Update()
                rs.MoveNext()
            Loop
            rs.Close()
            rs = Nothing
        End If

        Call RidimensionaPiede()


    End Sub

    ''' <summary>
    ''' CShort of the Shift flag gives -1 when Shift is held and 0 otherwise, so F8 and F9 act only
    ''' without Shift; Ctrl and Alt are not checked.
    ''' </summary>
    Private Sub DCProgetti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = CShort(eventArgs.Shift)
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa and is wrapped in % on both sides,
            ' so typing abc lists every open project whose short title contains abc.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DCProgetti.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            Call CaricaCB(DCProgetti, sql, "TitoloBreve", "id")

            ' After reloading, the combo text is reset to the title of the current C_ProgettoR,
            ' replacing the filter text; a failing lookup is skipped by On Error Resume Next.
            On Error Resume Next
            DCProgetti.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoR)

            With DCProgetti
                .Select(0, Len(.Text))
            End With

        End If
        ' F9 drops every filter, so closed projects are listed as well.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"

            Call CaricaCB(DCProgetti, sql, "TitoloBreve", "id")

            On Error Resume Next

            DCProgetti.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoR)

            With DCProgetti
                .Select(0, Len(.Text))
            End With

        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen competence site, fills in the administrative site from Id_SedeGlobale only
    ''' if it is still unset, then moves on.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_SedeComp = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) = True Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If

    End Sub
    ''' <summary>
    ''' For a project above 10000001 the competence site is recomputed from the project and focus
    ''' leaves at once, so tabbing in cannot change it. Otherwise the text is selected for editing.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        If C_ProgettoR > 10000001 Then

            C_SedeComp = Sede_progetto(C_ProgettoR)
            Me.Cursor = System.Windows.Forms.Cursors.Default

            If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            'se è un progetto allora imposto la sede amm
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()
            End If
        Else
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Handled = True stops the combo from processing the Enter or Tab character itself. Focus
    ''' moves on only once a competence site exists. The second IsNt check covers Id_SedeGlobale
    ''' itself being empty.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_SedeComp) Then
                If IsNt(C_SedeAmm) Then C_SedeAmm = Id_SedeGlobale
                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If

            End If

        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then Data.Focus()
    End Sub
    ''' <summary>
    ''' Entering this combo with no project chosen sends focus back to DCProgetti, so a project must
    ''' be set first.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        If IsNt(C_ProgettoR) Then
            DCProgetti.Focus()
        Else
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSedeAmm.Select(0, Microsoft.VisualBasic.Len(ComboSedeAmm.Text))
        End If
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_SedeAmm) Then
                Data.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeats the write-back of DCProgetti_Leave, so an administrative site changed after the
    ''' project still reaches the temporary rows; unlike that handler it does not call
    ''' RidimensionaPiede.
    ''' </summary>
    Private Sub ComboSedeAmm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.Leave

        If Not IsNt(C_ProgettoR) Then

            On Error Resume Next

            Dim rs As ADODB.Recordset
            rs = rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (ImponibileImporto+Imposta <> 0) and not (ImponibileImporto+Imposta IS NULL) order by ID"

            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until rs.EOF

                rs("IdProgettorendiconto").Value = C_ProgettoR
                rs("IdSedeComp").Value = C_SedeComp
                rs("IdSedeAmm").Value = C_SedeAmm

                rs.Update()
                rs.MoveNext()
            Loop
            rs.Close()
            rs = Nothing
        End If

    End Sub
    ''' <summary>
    ''' An empty date defaults to today, written with CStr and so in the current culture's date
    ''' format.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        If IsNt(Data.Text) Then
            Data.Text = CStr(Today)
        End If

        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab the text is run through Formatta_data, and OKData reports success. On
    ''' failure the text is reselected and focus stays here.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim OKData As Boolean

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim Testo As String = Data.Text
            Formatta_data(Testo, OKData)
            If OKData = False Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            Data.Text = Testo
            ' With a project set, DataDefinitivaLeggi must accept the date, or an error is shown
            ' and focus stays; without a project this check is skipped.
            If Not IsNt(C_ProgettoR) Then
                If DataDefinitivaLeggi(CDate(Data.Text)) = True Then
                Else
                    Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            Data_report.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The Enter event fires however focus arrives, including by mouse, so Data is checked again
    ''' here. ControllaDate is given the same date as both bounds, the current project and
    ''' Id_SedeGlobale rather than C_SedeAmm.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        'GUARDO SE LA DATA E' NELLA PRIMA NOTA VISTO CHE RENDICONTO=SI
        On Error Resume Next
        If IsDate(Data.Text) = False Then
            Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoR, Id_SedeGlobale) = False Then
            Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        ' Data_report takes the value of Data when it is not a valid date or still equals today.
        ' For example, if Data is yesterday and Data_report shows today, Data_report becomes
        ' yesterday.
        If IsDate(Data_report.Text) = False Or Data_report.Text = System.DateTime.Today Then Data_report.Text = Data.Text
        With Data_report
            .Select(0, Len(.Text))
        End With

    End Sub

End Class
