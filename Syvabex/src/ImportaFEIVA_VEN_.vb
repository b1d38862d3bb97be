' Imports an electronic invoice whose lines sit in a per-workstation table named FE_Temp plus
' NomePc, then posts it. Command8_Click checks the header fields and the lines, stamps project and
' site onto the rows, and refuses an invoice already found in Partitadoppia. It then calls the
' save and register routines, recreates the FatturaEl_ and RIFatturaEl_ work tables and clears the
' form for the next invoice. AddComboConti builds the account combo column on DataGrid3 and then
' chains to the VAT-treatment column, and optionally to the badge column and FillCella. FillCella
' copies stored values from plain grid columns into those combo cells, and the DCProgetti handlers
' steer keyboard focus.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        Dim M As Object
        Dim Data1, Data2 As Date

        If Not IsNumeric(C_Valuta) Then
            MsgBox(S_SelCurr)
            Exit Sub
        End If

        ' The payment id is written to row ID 1 as soon as one is chosen, before the other checks,
        ' so it stays in the table even if a later check aborts the posting.
        If Not IsNt(C_Pagamento) Then
            sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
            cn.Execute(sql, M)
        End If

        ' These header failures set Errore; the date-range, payment-account and line checks
        ' further down exit without setting it.
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Errore = True
            Exit Sub
        End If

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(C_ProgettoR) Then
            MsgBox(S_MancaProgetto)
            Errore = True
            Exit Sub
        End If

        If IsNt(C_SedeComp) Then
            MsgBox(S_MancaSede)
            DCProgetti.Focus()
            Errore = True
            Exit Sub
        End If

        ' When no separate administrative site is used, it takes the competence site's value, so
        ' the check below fails only if both are empty.
        If Not (UsaSedeAmm) Then
            C_SedeAmm = C_SedeComp
        End If
        If IsNt(C_SedeAmm) Then
            MsgBox(S_MancaSede)
            ComboSedeAmm.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(C_Pagamento) Then
            MsgBox("Mancano le condizioni di pagamento")
            DataPagamto.Focus()
            Errore = True
            Exit Sub
        End If
        ' Past the check above a payment is known to exist, so row 1 gets it again
        ' unconditionally.
        sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
        cn.Execute(sql, M)


        Data1 = Data.Text
        Data2 = Data_report.Text
        ' Both date checks must pass: first against the chosen project and competence site, then
        ' against project 0 and the global site Id_SedeGlobale.
        If Not ControllaDate(Data1, Data2, C_ProgettoR, C_SedeComp) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        Data1 = Data.Text
        Data2 = Data_report.Text
        If Not ControllaDate(Data1, Data2, 0, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The payment block runs only when a payment date was typed; it then needs an account, a
        ' contact if F_UsaContatto says the account uses one, and a date accepted for both the
        ' global site and the chosen project and site.
        If Not IsNt(DataPag.Text) Then

            If IsNt(C_contoPag) Then
                MsgBox(S_MancaConto)
                DCBItem.Focus()
                Exit Sub
            End If

            Data1 = DataPag.Text
            Data2 = DataPag.Text
            If Not ControllaDate(Data1, Data2, 0, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataPag.Focus()
                Exit Sub
            End If

            If F_UsaContatto(C_contoPag) Then
                If IsNt(C_ContattoPag) Then
                    MsgBox(S_MancaDebitor)
                    DcConto.Focus()
                    Exit Sub
                End If
            End If

            Data1 = DataPag.Text
            Data2 = DataPag.Text


            ' Data1 and Data2 both hold DataPag here, so passing them in swapped order gives the
            ' same result as the earlier call.
            If Not ControllaDate(Data2, Data1, C_ProgettoR, C_SedeComp) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataPag.Focus()
                Exit Sub
            End If

        End If

        With rrcd1
            ' Any line with a non-zero, non-null taxable amount and no positive IdTraiva blocks
            ' posting; e.g. ImponibileImporto 100 with IdTraiva 0 returns a row and the message
            ' appears, while a line with ImponibileImporto 0 is ignored.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (IdTraiva Is NULL Or Not IdTraiva > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox("Manca Trattamento IVA !!")
                Exit Sub
            End If
            .Close()
        End With


        With rrcd1
            ' Same rule for the ledger account: a taxable line needs an idConto greater than 0.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (idConto Is NULL Or Not idConto > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox(S_MancaConto)
                Exit Sub
            End If
            .Close()
        End With

        With rrcd1
            ' Row ID 1 carries the invoice header; if it is missing nothing is written and no
            ' message is shown.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Fields("IdProgettorendiconto").Value = C_ProgettoR
                .Fields("IdSedeComp").Value = C_SedeComp
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("DataTransazione").Value = Data.Text
                .Fields("DataReport").Value = Data_report.Text
                .Fields("IdContatto").Value = C_Contatto
                .Fields("IdValuta").Value = C_Valuta
                .Fields("IdPagamento").Value = C_Pagamento

                .Update()
            End If
            .Close()
        End With

        With rrcd1
            ' Only lines whose ImponibileImporto plus Imposta is non-zero get project and sites;
            ' e.g. 100+22=122 is updated, 0+0 is skipped, and a null in either column makes the
            ' sum null and skips the row.
            sql = "SELECT * FROM FE_Temp" & NomePc & " where (ImponibileImporto+Imposta <> 0) and not (ImponibileImporto+Imposta IS NULL) order by ID"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not .EOF

                .Fields("IdProgettorendiconto").Value = C_ProgettoR
                .Fields("IdSedeComp").Value = C_SedeComp
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Update()

                .MoveNext()
            Loop
            .Close()
        End With

        With rrcd1
            ' A line matching an existing Partitadoppia entry on contact, invoice date and invoice
            ' number aborts before anything is saved.
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Close()
                MsgBox("Fattura già registrata!!!!")
                Exit Sub
            End If
            .Close()
        End With

        ' Order of saving: contact data first, then the VAT register (sales routine when Tipoiva
        ' contains a V, purchase routine otherwise), then the invoice itself.
        SalvaAnagrafica()

        If Tipoiva Like ("*V*") Then
            LggRegistraV()
        Else
            LggRegistraA()
        End If

        SalvaFattura()

        ' From here on errors are ignored, so a failing payment registration, a DROP of a table
        ' that does not exist, or a failing CREATE does not stop the reset below.
        On Error Resume Next


        ' Payment is registered only with both date and account; if the account uses a contact, a
        ' payment contact is needed too.
        If Not IsNt(DataPag.Text) And Not IsNt(C_contoPag) Then
            If F_UsaContatto(C_contoPag) Then
                If Not IsNt(C_ContattoPag) Then
                    LggRegistraInc()
                End If
            Else
                LggRegistraInc()
            End If
        End If


        RidimensionaRipartisci()

        sql = "DROP TABLE FatturaEl_" & NomePc
        cn.Execute(sql, M)

        ' The work table is rebuilt empty with an identity id and a Testo column of up to 4000
        ' characters.
        sql = "CREATE TABLE FatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int Not NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (4000)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql, M)

        On Error Resume Next

        sql = "DROP TABLE RIFatturaEl_" & NomePc
        cn.Execute(sql, M)

        ' The second work table gets the same shape but with nvarchar(MAX) text.
        sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql, M)

        ' Header values are cleared and the total set to 0,00 before InitFE and the resize
        ' routines redraw the form.
        Data_report.Text = ""
        DataDoc.Text = ""
        TFatt.Text = "0,00"
        C_Contatto = 0
        C_Valuta = 0
        C_Pagamento = 0
        C_Tipo_Contatto = 0

        InitFE()

        RidimensionaIntestazione()
        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        AzzeraAnagrafica()

    End Sub

    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs only once a project is chosen, and adds the column only when DataGrid3 has no BLine
    ''' column yet. The list holds accounts of project 10000001 in mastro 1, or in mastro 3 with
    ''' groups starting with B.; Option10 puts the report code before the name, and rows are sorted
    ''' by the same text that is shown.
    ''' </summary>
    Private Sub AddComboConti()
        If IsNt(C_ProgettoR) Then Exit Sub
        Apri_Cs()
        Dim Scmd As SqlClient.SqlCommand
        Dim AdpCert As SqlClient.SqlDataAdapter
        Dim sqlComm As String
        DtBLine = New DataTable
        sqlComm = ""
        If DataGrid3.Columns("BLine") Is Nothing Then


            sqlComm = "SELECT "
            sqlComm &= vbCrLf & " IDConto"
            If Option10.Checked Then
                sqlComm &= vbCrLf & "  , ContoReport  + ' ' + NomeConto "
            Else
                sqlComm &= vbCrLf & "  , NomeConto + ' ' + ContoReport "
            End If
            sqlComm &= vbCrLf & " as BLine "
            sqlComm &= vbCrLf & " FROM  Conti  "
            sqlComm &= vbCrLf & " where "
            sqlComm &= vbCrLf & " (IdProgetto = 10000001 and  Idmastro = 1) "
            sqlComm &= vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 3 and IdGruppi like 'B.%')"
            sqlComm &= vbCrLf & " ORDER by "
            If Option10.Checked Then
                sqlComm &= vbCrLf & " ContoReport  + ' ' + NomeConto "
            Else
                sqlComm &= vbCrLf & " NomeConto + ' ' + ContoReport "
            End If

            Scmd = New SqlClient.SqlCommand(sqlComm, cs)
            AdpCert = New SqlClient.SqlDataAdapter(Scmd)

            DtBLine.Clear()
            DtBLine.Load(Scmd.ExecuteReader())

            ColBLine.Name = "BLine"
            ColBLine.DataSource = DtBLine
            ColBLine.DisplayMember = "BLine"
            ColBLine.DataPropertyName = "BLine"
            ColBLine.ValueMember = "IDConto"
            ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsBLine.DataSource = DtBLine
            ' The connection is closed before the column is added; the DataTable already holds all
            ' rows after Load.
            Cs_close(cs, Scmd)
            DataGrid3.Columns.Add(ColBLine)
            ColBLine.Width = 300
            DataGrid3.Columns("BLine").Visible = True
            ' The VAT-treatment column always follows the accounts column; the badge column and
            ' the cell filling happen only when L_BadgeCol is set.
            AddComboIdTraiva()
            If L_BadgeCol Then
                AddComboBadge()
                FillCella()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads VAT treatments with Tipo from 2 to 89 inclusive into the CBTraiva combo column,
    ''' showing Descrizione and keeping IdAutoNumber as the value. Like the accounts column, it is
    ''' added only if missing.
    ''' </summary>
    Private Sub AddComboIdTraiva()
        Apri_Cs()
        Dim Scmd As SqlClient.SqlCommand
        Dim AdpCert As SqlClient.SqlDataAdapter
        DtTipoIva = New DataTable

        If DataGrid3.Columns("CBTraiva") Is Nothing Then

            sql = "SELECT IdAutoNumber, Descrizione,Tipo, Sigla, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
            sql = sql & vbCrLf & " From IvaTrattamento IT"
            sql = sql & vbCrLf & " WHERE Tipo between 2 and 89"
            sql = sql & vbCrLf & "  ORDER BY Tipo, Sigla, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

            SalvaInTxtComando(sql)
            Scmd = New SqlClient.SqlCommand(sql, cs)
            AdpCert = New SqlClient.SqlDataAdapter(Scmd)

            DtTipoIva.Clear()
            DtTipoIva.Load(Scmd.ExecuteReader())

            ColTipoIva.Name = "CBTraiva"
            ColTipoIva.DataSource = DtTipoIva
            ColTipoIva.DisplayMember = "Descrizione"
            ColTipoIva.DataPropertyName = "Descrizione"
            ColTipoIva.ValueMember = "IdAutoNumber"
            ColTipoIva.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsTipoIva.DataSource = DtTipoIva
            Cs_close(cs, Scmd)
            DataGrid3.Columns.Add(ColTipoIva)
            ColTipoIva.Width = 200
            DataGrid3.Columns("CBTraiva").Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Loads every contact as company name plus badge, with ISNULL turning a null part into an
    ''' empty string. The result goes into the CBadge combo column, which is added only if missing.
    ''' </summary>
    Private Sub AddComboBadge()
        Apri_Cs()
        Dim Scmd As SqlClient.SqlCommand
        Dim AdpCert As SqlClient.SqlDataAdapter
        Dim sqlComm As String
        DtBadge = New DataTable
        sqlComm = ""
        If DataGrid3.Columns("CBadge") Is Nothing Then


            sqlComm = "SELECT "
            sqlComm &= vbCrLf & " IDContatto"
            sqlComm &= vbCrLf & "  , ISNULL(NomeSocietà, '') + ' ' + ISNULL(Badge, '') "
            sqlComm &= vbCrLf & " as CBadge "
            sqlComm &= vbCrLf & " FROM  Contatti  "
            sqlComm &= vbCrLf & " ORDER by "
            sqlComm &= vbCrLf & " NomeSocietà + ' ' + Badge "
            Scmd = New SqlClient.SqlCommand(sqlComm, cs)
            AdpCert = New SqlClient.SqlDataAdapter(Scmd)

            DtBadge.Clear()
            DtBadge.Load(Scmd.ExecuteReader())

            ColBadge.Name = "CBadge"
            ColBadge.DataSource = DtBadge
            ColBadge.DisplayMember = "CBadge"
            ColBadge.DataPropertyName = "CBadge"
            ColBadge.ValueMember = "IDContatto"
            ColBadge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsBadge.DataSource = DtBadge
            Cs_close(cs, Scmd)
            DataGrid3.Columns.Add(ColBadge)
            ColBadge.Width = 180
            DataGrid3.Columns("CBadge").Visible = True

        End If
    End Sub


    ''' <summary>
    ''' For each DataGrid3 row, copies Check1 into the account combo, DesIva into the VAT combo (an
    ''' empty string when DesIva is empty), and Check2 into the badge combo. On Error Resume Next
    ''' lets one bad row or value fail without stopping the loop. It then fills the Blined combo of
    ''' DataGrid1 from its Check1 column.
    ''' </summary>
    Private Sub FillCella()
        If DataGrid3 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid3.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next

        DataGrid3.Rows(0).Selected = True
        Dim i As Integer
        i = 0
        Dim ultima As Integer
        ultima = DataGrid3.RowCount - 1
        For i = 0 To ultima
            DataGrid3.Rows(i).Selected = True
            Dim row As DataGridViewRow = DataGrid3.Rows(i)
            If Not IsNt(DataGrid3.Rows(i).Cells("Check1").Value) Then
                Stringa = DataGrid3.Rows(i).Cells("Check1").Value
                Dim cc As DataGridViewComboBoxCell
                cc = DirectCast(row.Cells("Bline"), DataGridViewComboBoxCell)
                cc.Value = Stringa
            End If
            If Not IsNt(DataGrid3.Rows(i).Cells("DesIva").Value) Then
                Stringa = DataGrid3.Rows(i).Cells("DesIva").Value
                Dim tt As DataGridViewComboBoxCell
                tt = DirectCast(row.Cells("CBTraiva"), DataGridViewComboBoxCell)
                tt.Value = Stringa

            Else
                Stringa = ""
                Dim tt As DataGridViewComboBoxCell
                tt = DirectCast(row.Cells("CBTraiva"), DataGridViewComboBoxCell)
                tt.Value = Stringa
            End If

            If DataGrid3.Columns("CBadge") Is Nothing Then
            Else

                ' A row whose account does not use badges gets a light-yellow badge cell, and its
                ' badge is cleared in the work table.
                If Not IsDBNull(DataGrid3.Rows(i).Cells("IdConto").Value) Then
                    Dim IdConto As Double
                    IdConto = CDbl(DataGrid3.Rows(i).Cells("IdConto").Value)

                    If Not IsNt(IdConto) And Not F_UsaBadge(IdConto) Then
                        DataGrid3.Rows(i).Cells("CBadge").Style.BackColor = Color.LightYellow
                        ' The grid row index i is used as the ID in the WHERE clause.
                        sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & i
                        cn.Execute(sql)
                    End If
                End If

                If Not IsNt(DataGrid3.Rows(i).Cells("Check2").Value) Then
                    Stringa = DataGrid3.Rows(i).Cells("Check2").Value
                    Dim cc As DataGridViewComboBoxCell
                    cc = DirectCast(row.Cells("CBadge"), DataGridViewComboBoxCell)
                    cc.Value = Stringa
                End If
            End If


            DataGrid3.Rows(i).Selected = False

        Next
        Dim yy As Integer

        ' Second pass over DataGrid1, using a Do loop with a manual counter in place of For.
        yy = DataGrid1.Rows.Count - 1
        i = 0
        Do While i <= yy
            DataGrid1.Rows(i).Selected = True
            If Not IsNt(DataGrid1.Rows(i).Cells("Check1").Value) Then
                Stringa = DataGrid1.Rows(i).Cells("Check1").Value
                Dim cc As DataGridViewComboBoxCell
                cc = DirectCast(DataGrid1.Rows(i).Cells("Blined"), DataGridViewComboBoxCell)
                cc.Value = Stringa
            End If

            DataGrid1.Rows(i).Selected = False
            i = i + 1
        Loop

    End Sub
    ''' <summary>
    ''' Copies Check1 into the Blined combo cell for each DataGrid1 row that has a value.
    ''' </summary>
    Private Sub FillCellaDG1()
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        DataGrid1.Rows(0).Selected = True


        Dim i As Integer

        ' The inner pass runs once for every row of the outer loop and writes the same values each
        ' time, so the final cells equal those from a single pass.
        For Each r As DataGridViewRow In DataGrid1.Rows
            Dim ultima As Integer
            ultima = DataGrid1.Rows.Count - 1
            For i = 0 To ultima


                DataGrid1.Rows(i).Selected = True
                If IsNt(DataGrid1.Rows(i).Cells("Check1").Value) = False Then
                    Stringa = DataGrid1.Rows(i).Cells("Check1").Value
                    Dim cc As DataGridViewComboBoxCell
                    cc = DirectCast(DataGrid1.Rows(i).Cells("Blined"), DataGridViewComboBoxCell)
                    cc.Value = Stringa
                End If

            Next
        Next


    End Sub

    ''' <summary>
    ''' Forces the fill order: focus goes back to the VAT type combo, or the sezionale combo, until
    ''' each is chosen. Otherwise it shows the chosen project's TitoloBreve from Progetti and
    ''' selects the text.
    ''' </summary>
    Private Sub DCProgetti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetti.Enter
        If IsNt(Tipoiva) Then
            Combo4.Focus()
        ElseIf IsNt(Sezionale_Iva) Then
            DCSezionale.Focus()
        Else
            If Not IsNt(C_ProgettoR) Then
                DCProgetti.Text = CaricaValore("Progetti", "TitoloBreve", "ID", C_ProgettoR)
            End If
            With DCProgetti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) moves on only when a project is set. A project id above 10000001 goes
    ''' to the administrative site when UsaSedeAmm is true, else to the date; 10000001 or below goes
    ''' to ComboSede. For example, 10000002 without an administrative site lands on Data.
    ''' </summary>
    Private Sub DCProgetti_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetti.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(C_ProgettoR) Then

                If C_ProgettoR > 10000001.0# Then
                    If UsaSedeAmm() Then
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

End Class
