' Edits the rows of one double-entry transaction in PartitaDoppiaExtra, identified by
' VariabiliComuni.N_transizione and Sede_Passaggio. Picking an account in DcBItem sets C_Conto,
' C_IdGruppo and C_Progetto. Focus then moves to the contact combo DataCombo2 or to Description,
' depending on Funzioni_leggi_conto_fornitori.IdContoLeggi. Currency state is kept in C_Valuta and
' shown in DCValute, and Cambio converts the entered amount with the rate valid on Data_report.
' Both command buttons reach Aggiorna only when IsNothing.IsNt accepts both balance boxes;
' otherwise they warn and call Prepara_inserimento.
Partial Friend Class M_Partitadoppia_Extra
    Inherits System.Windows.Forms.Form
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Scratch query text shared by the query-building methods; each one overwrites it before use,
    ''' so its content is only meaningful inside the method that just built it.
    ''' </summary>
    Dim sql As String
    Dim C_ProgettoRendiconto As Double
    Dim C_IdGruppo As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    ''' <summary>
    ''' Currency id; the value 1001 is treated specially by Cambio (amounts only read above it) and
    ''' by Correggi_Valuta (euro columns copied into amount columns).
    ''' </summary>
    Dim C_Valuta As Double
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Importodepositi As System.Windows.Forms.TextBox
    Public WithEvents Importoprelievi As System.Windows.Forms.TextBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItem As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents saldoeuro As System.Windows.Forms.TextBox
    Public WithEvents saldo As System.Windows.Forms.TextBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Returns the amount in Importodepositi or Importoprelievi converted with the rate valid on
    ''' Data_report for the currency in DCValute, rounded to 2 decimals; returns 0 when the date or
    ''' currency is missing or no rate row is found.
    ''' </summary>
    Private Function Cambio() As Decimal
        Dim Importo As Decimal
        Dim Tasso As Decimal
        Cambio = 0
        If Not IsDate(Data_report.Text) Or IsNothing.IsNt(Data_report.Text) Then
            Exit Function
        End If
        If IsNothing.IsNt(DCValute.Text) Then
            Exit Function
        End If
        ' Rebuilding the date from year, month and day drops any time part, so the range checks
        ' below compare dates only.
        Dim DataCambio As Date = DateSerial(Year(CDate(Data_report.Text)), Month(CDate(Data_report.Text)), Day(CDate(Data_report.Text)))
        sql = "select * from "
        ' The rate table is chosen at run time by ValutaIdeale.F_UsaUic; both tables are queried
        ' with the same columns.
        If ValutaIdeale.F_UsaUic() Then
            sql &= vbCrLf & " CambiUIC  "
        Else
            sql &= vbCrLf & " CambiInfoEuro  "
        End If
        sql &= vbCrLf & " where ("
        ' The two "<" / "=" pairs express inizio <= date and fine >= date, so a rate period that
        ' starts or ends on the report date still matches.
        sql = sql & vbCrLf & " (inizio <" & ModuliUniversali.StringaData(DataCambio)
        sql = sql & vbCrLf & " or inizio = " & ModuliUniversali.StringaData(DataCambio) & ")"
        sql &= vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >" & ModuliUniversali.StringaData(DataCambio)
        sql = sql & vbCrLf & " or fine = " & ModuliUniversali.StringaData(DataCambio) & ")"
        sql &= vbCrLf & ") AND "
        sql &= vbCrLf & " ("
        ' Single quotes in the currency text are doubled so the value stays inside the SQL string
        ' literal.
        sql = sql & vbCrLf & " isoValuta = '" & Replace(DCValute.Text, "'", "''")
        sql &= "' )"
        ' Newest period first, so when periods overlap the most recent start wins; only the first
        ' row is read.
        sql &= vbCrLf & " ORDER BY Inizio desc"
        Importo = 0
        ' An amount is taken only for currencies whose id is above 1001; otherwise Importo stays 0
        ' and the result is 0.
        If Not IsNothing.IsNt(Importodepositi.Text) And C_Valuta > 1001 Then
            Importo = CDec(Importodepositi.Text)
        End If
        ' Runs after the deposit check, so if both boxes hold a value the withdrawal amount wins.
        If Not IsNothing.IsNt(Importoprelievi.Text) And C_Valuta > 1001 Then
            Importo = CDec(Importoprelievi.Text)
        End If
        ModuliUniversali.rrcd30.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From here on errors are ignored, so a bad field read still falls through to Close
        ' instead of leaving rrcd30 open.
        On Error Resume Next
        If ModuliUniversali.rrcd30.EOF Or ModuliUniversali.rrcd30.BOF Then
            Cambio = 0
        Else
            If Not IsNothing.IsNt(ModuliUniversali.rrcd30.Fields("Tasso").Value) Then
                ' The rate is scaled by 1,000,000 and rounded, i.e. kept to 6 decimals; e.g.
                ' 1.2345678 becomes 1234568.
                Tasso = CDec(Math.Round(ModuliUniversali.rrcd30.Fields("Tasso").Value * 1000000))
            End If
            If IsNothing.IsNt(Tasso) Then
                Cambio = 0
            Else
                ' Dividing by the scaled rate and multiplying back by 1,000,000 gives Importo /
                ' rate; e.g. 100 / 1234568 * 1000000 = 81.0000016, rounded to 81.00. The division
                ' only runs when IsNothing.IsNt accepts Tasso.
                Cambio = Math.Round((Importo + 0) / Tasso * 1000000, 2)
            End If
        End If
        ModuliUniversali.rrcd30.Close()
    End Function

    ''' <summary>
    ''' Fills DataCombo2 with the contacts that have a BudgetsCoFinanziati row for the current
    ''' account C_Conto, then preselects C_Contatto if one is set.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        If IsNothing.IsNt(C_Conto) Then
            Exit Sub
        End If
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        ' Grouping collapses a contact that has several budget rows for the same account into a
        ' single list entry.
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà  + ' ' + Badge "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        If Not IsNothing.IsNt(C_Contatto) Then
            ' Display text is built from the same NomeSocietà + ' ' + Badge expression as the list
            ' items, so it matches an entry.
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the checkbox state into the definito flag of every row of the current transaction,
    ''' site and project, then calls Ridimensiona.
    ''' </summary>
    Private Sub Check3_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
        ModuliUniversali.tblinput1 = "update PartitaDoppiaExtra set "
        If Not (Check3.CheckState = System.Windows.Forms.CheckState.Checked) Then
            ModuliUniversali.tblinput1 &= " definito = 0"
        Else
            ModuliUniversali.tblinput1 &= " definito = 1"
        End If
        ModuliUniversali.tblinput1 &= " Where PartitaDoppiaExtra.numerotransazione = "
        ModuliUniversali.tblinput1 &= CStr(VariabiliComuni.N_transizione)
        ModuliUniversali.tblinput1 &= " and idsede = "
        ModuliUniversali.tblinput1 &= CStr(VariabiliComuni.Sede_Passaggio)
        ' Unlike Correggi_Valuta, this update is also filtered by idprogettorendiconto, so only
        ' rows of VariabiliComuni.Id_Project's rendiconto change.
        ModuliUniversali.tblinput1 = ModuliUniversali.tblinput1 & " and idprogettorendiconto = " & CStr(VariabiliComuni.Id_Progetto)
        ModuliUniversali.EseguiSqlComm(ModuliUniversali.tblinput1)
        On Error Resume Next
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' F8 without Shift runs a free-text search over all contacts, matching the typed text against
    ''' the company name, the badge, or both joined with a space.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before being placed inside the
            ' LIKE pattern, each of the three times.
            sql = sql & vbCrLf & " nomesocietà like '%" & ModuliUniversali.Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & ModuliUniversali.Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & ModuliUniversali.Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            ' After reloading, the text is reset to the badge of VariabiliComuni.Id_Badge followed
            ' by the name of C_Contatto, replacing what the user typed.
            DataCombo2.Text = Funzioni_leggi_conto_fornitori.F_Badge(VariabiliComuni.Id_Badge) & " " & CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the DcBItem account list according to the checked option; every variant hides
    ''' accounts whose ContoReport ends in ".0".
    ''' </summary>
    Private Sub CaricaDcBItem()
        ' Option12: accounts of project 10000001 plus, when a rendiconto project is set, those of
        ' that project; accounts linked in tipoanagrafica are not excluded here.
        If Option12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNothing.IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql &= CStr(C_ProgettoRendiconto)
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNothing.IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql &= CStr(C_ProgettoRendiconto)
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        CaricaValoriControlli.CaricaCB(DcBItem, sql, "Nomeconto", "idconto")
        On Error Resume Next
        ' Restores the shown text of the current account after the list is replaced; errors are
        ' ignored if C_Conto is not in the new list.
        DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub

    ''' <summary>
    ''' Shows the currency of C_Valuta; when none is set, takes it from the rows already saved for
    ''' this transaction and site.
    ''' </summary>
    Private Sub Visualizza_Valuta()
        If Not IsNothing.IsNt(C_Valuta) Then
            DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        Else
            ' Grouping by idValuta yields one row per distinct currency; only the first is read
            ' below.
            ModuliUniversali.TblInput = "Select idValuta from PartitaDoppiaExtra where not idValuta is null and NumeroTransazione = " & CStr(VariabiliComuni.N_transizione) & " and idsede = " & CStr(VariabiliComuni.Sede_Passaggio) & "  group by idValuta"
            ModuliUniversali.rrcd0.Open(ModuliUniversali.TblInput, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If the transaction has no currency yet, MoveFirst or the field read fails silently
            ' and C_Valuta keeps its previous value.
            On Error Resume Next
            ModuliUniversali.rrcd0.MoveFirst()
            C_Valuta = CDbl(ModuliUniversali.rrcd0.Fields("IdValuta").Value)
            ModuliUniversali.rrcd0.Close()
            DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If
    End Sub

    ''' <summary>
    ''' Loads the full currency list into DCValute only when a rendiconto project is set, then shows
    ''' C_Valuta's description if one is set.
    ''' </summary>
    Private Sub Carica_Valuta()
        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
            ModuliUniversali.TblInput = "select * from progetti where id ="
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & CStr(C_ProgettoRendiconto)
            CaricaValoriControlli.CaricaCB(DCValute, "select id,descrizione from valute order by descrizione", "Descrizione", "ID")
            On Error Resume Next
        End If
        If Not IsNothing.IsNt(C_Valuta) Then
            DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If
    End Sub

    ''' <summary>
    ''' On a committed account choice, stores it in C_Conto, looks up its group and project, and
    ''' decides whether a contact must be chosen next.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBItem.SelectionChangeCommitted
        If DcBItem.SelectedValue Is Nothing Then
        Else
            C_Conto = CDbl(DcBItem.SelectedValue)
            DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)
            If IsNothing.IsNt(C_Conto) Then
                DcBItem.Focus()
            Else
                ' C_IdGruppo comes from Funzioni_base.Conto_Collegato; both ids are copied into
                ' the shared VariabiliComuni variables before IdContoLeggi is called with them.
                C_IdGruppo = Funzioni_base.Conto_Collegato(C_Conto)
                ModuliUniversali.TblInput = "select * from Conti where idconto = "
                ModuliUniversali.TblInput &= CStr(C_Conto)
                ModuliUniversali.rrcd0.Open(ModuliUniversali.TblInput, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                On Error Resume Next
                C_Progetto = CDbl(ModuliUniversali.rrcd0.Fields("idprogetto").Value)
                ModuliUniversali.rrcd0.Close()
                If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo) Then
                    VariabiliComuni.Variabile_passaggio = C_Conto
                    VariabiliComuni.Variabile_passaggio1 = C_IdGruppo
                    ' When IdContoLeggi returns False the account takes no contact: C_Contatto is
                    ' reset to 0, the contact text cleared, and input moves to Description.
                    If Not Funzioni_leggi_conto_fornitori.IdContoLeggi(VariabiliComuni.Variabile_passaggio, VariabiliComuni.Variabile_passaggio1) Then
                        C_Contatto = 0
                        Description.Enabled = True
                        DataCombo2.Text = ""
                        DataCombo2.Text = ""
                        Description.Focus()
                        Exit Sub
                    End If
                    ' Otherwise a contact is required, so the contact combo is enabled and
                    ' focused.
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enforces entry order: Data and then Data_report must hold valid dates before the account
    ''' list is loaded; otherwise focus is sent back to the first invalid one.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Enter
        If Not IsDate(Data.Text) Then
            Data.Focus()
        Else
            If Not IsDate(Data_report.Text) Then
                Data_report.Focus()
            Else
                On Error Resume Next
                DcBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                CaricaDcBItem()
                With DcBItem
                    ' Selecting the whole text lets the next keystroke replace it.
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the commit logic on every keypress using the C_Conto already stored, not the text
    ''' being typed.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress
        If IsNothing.IsNt(C_Conto) Then
            DcBItem.Focus()
        Else
            C_IdGruppo = Funzioni_base.Conto_Collegato(C_Conto)
            ModuliUniversali.TblInput = "select * from Conti where idconto = "
            ModuliUniversali.TblInput &= CStr(C_Conto)
            ModuliUniversali.rrcd0.Open(ModuliUniversali.TblInput, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            ' MoveFirst is called here before reading idprogetto, unlike in the
            ' SelectionChangeCommitted handler.
            ModuliUniversali.rrcd0.MoveFirst()
            C_Progetto = CDbl(ModuliUniversali.rrcd0.Fields("idprogetto").Value)
            ModuliUniversali.rrcd0.Close()
            If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo) Then
                VariabiliComuni.Variabile_passaggio = C_Conto
                VariabiliComuni.Variabile_passaggio1 = C_IdGruppo
                If Not Funzioni_leggi_conto_fornitori.IdContoLeggi(VariabiliComuni.Variabile_passaggio, VariabiliComuni.Variabile_passaggio1) Then
                    C_Contatto = 0
                    Description.Enabled = True
                    DataCombo2.Text = ""
                    Description.Focus()
                    Exit Sub
                End If
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes C_Valuta into every row of the transaction for this site, regardless of project.
    ''' </summary>
    Private Sub Correggi_Valuta()
        sql = "update PartitaDoppiaExtra set idValuta=" & CStr(C_Valuta) & " where NumeroTransazione=" & CStr(VariabiliComuni.N_transizione) & " and idsede=" & CStr(VariabiliComuni.Sede_Passaggio)
        ModuliUniversali.EseguiSqlComm(sql)
        ' For currency 1001 the euro columns are copied into the amount columns, so both pairs
        ' hold the same values.
        If C_Valuta = 1001 Then
            sql = "update PartitaDoppiaExtra set importodepositi=Eurodepositi where NumeroTransazione=" & CStr(VariabiliComuni.N_transizione) & " and idsede=" & CStr(VariabiliComuni.Sede_Passaggio)
            ModuliUniversali.EseguiSqlComm(sql)
            sql = "update PartitaDoppiaExtra set importoprelievi=Europrelievi where NumeroTransazione=" & CStr(VariabiliComuni.N_transizione) & " and idsede=" & CStr(VariabiliComuni.Sede_Passaggio)
            ModuliUniversali.EseguiSqlComm(sql)
        End If
    End Sub

    ''' <summary>
    ''' Save-and-close with confirmation: if the balances pass, the user is asked whether to save,
    ''' and the form closes whether or not they agree.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        If Not IsNothing.IsNt(saldoeuro.Text) Or Not IsNothing.IsNt(saldo.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongBalance(), MsgBoxStyle.OkOnly)
            Data.Focus()
            Prepara_inserimento()
        Else
            If MsgBox(ModuleTraduzioni.S_Salvo(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                Aggiorna()
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Save-and-close without confirmation; it does nothing at all when IsNothing.IsNt accepts the
    ''' grid's row count.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        If Not IsNothing.IsNt(saldoeuro.Text) Or Not IsNothing.IsNt(saldo.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongBalance(), MsgBoxStyle.OkOnly)
            Data.Focus()
            Prepara_inserimento()
        Else
            ' The busy cursor is shown only while Aggiorna runs and is reset before the form
            ' closes.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Aggiorna()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Close()
        End If
    End Sub
End Class
