' Records and lists PartitaDoppiaExtra rows of one transaction on a Windows form. Salvataggio
' checks the entries, writes one row through the ADODB recordset rrcd1 on cn, then calls Aggiorna
' and Ridimensiona. Ridimensiona reloads the grid through a SqlClient command on cs. State shared
' with other code decides what is written and shown: N_riga chooses between inserting and editing,
' and N_transizione and Sede_Passaggio link each saved row to the grid filter. When a check or a
' write fails, the method sets Errore and returns.
Imports System.Data.SqlClient

Partial Friend Class M_Partitadoppia_Extra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created again by each Ridimensiona call from cs, then passed to Cs_close.
    ''' </summary>
    Dim Command As SqlCommand
    ''' <summary>
    ''' Holds the text of the last grid query so the same rows can be exported later.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private Stringa_sql As String

    ''' <summary>
    ''' Its CheckState is stored in the Spunta field when a row is saved.
    ''' </summary>
    Public WithEvents Check1 As System.Windows.Forms.CheckBox

    Private Sub Salvataggio()

        'controllo che sia inserita una quadratura corretta
        If Check3.CheckState = CheckState.Checked Then
            ' Not binds tighter than And, so this stops only when a local amount is filled and its
            ' euro amount is empty.
            If Not IsNt(Importodepositi.Text) And IsNt(Eurodepositi.Text) Then
                MsgBox(S_WrongBalance())
                Exit Sub
            End If
            If Not IsNt(Importoprelievi.Text) And IsNt(Europrelievi.Text) Then
                MsgBox(S_WrongBalance())
                Exit Sub
            End If
        End If


        ControllaQuadriBilancio()
        ' ControllaQuadriBilancio is expected to set verofalso when the save must stop.
        If verofalso = True Then Exit Sub

        With Me
            ' A missing account only moves focus, with no message and without setting Errore. A
            ' missing description only moves focus here; the save stops for it further down.
            If IsNt(C_Conto) = True Then
                .DcBItem.Focus()
                Exit Sub

            Else
                If IsNt(C_descrizione) = True Then
                    .Description.Focus()
                End If
            End If


            If IsNt(C_IdGruppo) = True Then
                MsgBox(S_ScegliConto())
                .DcBItem.Focus()

                Errore = True
                Exit Sub

            End If

            If IsDate(.Data.Text) = False Then
                MsgBox(S_WrongDate())
                Errore = True
                Exit Sub
            End If
            If IsDate(.Data_report.Text) = False Then
                MsgBox(S_WrongDate())
                Errore = True
                Exit Sub
            End If

            If IsNumeric(.Eurodepositi.Text) = False Then
                MsgBox(S_WrongBalance())


                Errore = True
                Exit Sub
            End If
            If IsNumeric(.Europrelievi.Text) = False Then
                MsgBox(S_WrongBalance())

                Errore = True
                Exit Sub
            End If


            If IsNt(.Eurodepositi.Text) = True And IsNt(.Europrelievi.Text) = True Then
                MsgBox(S_WrongAmount())

                Errore = True
                Exit Sub
            End If
            If IsNt(C_descrizione) = True Then
                MsgBox(S_NonCompleto())

                Errore = True
                Exit Sub
            End If

            If IsNt(C_Conto) = True Then
                MsgBox(S_MancaConto())

                Errore = True
                Exit Sub
            End If

            If IsNt(C_Valuta) = True Then
                MsgBox(S_SelCurr())

                Errore = True
                Exit Sub
            End If


            'controlla che sia un conto di cassa
            If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo) Then
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo

                ' When IdContoLeggi returns True, the row needs a contact. DataCombo2 is enabled
                ' and focused, and the save stops.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                Else
                    If IsNt(C_Contatto) = True Then
                        Errore = True


                        .DataCombo2.Enabled = True
                        .DataCombo2.Focus()

                        Exit Sub
                    End If
                End If
            End If

            ' Only rendiconto project ids above 10000001 take their seat of competence from
            ' Sede_progetto; others keep the current C_SedeCompetenza.
            If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            End If

            If IsNt(N_riga) = True Then
                ' With no row number, a query that selects idtransazione 0 gives an open keyset
                ' recordset, and AddNew appends the new row to it. Otherwise the existing row is
                ' opened with a pessimistic lock for editing.
                TblInput = "select * from PartitaDoppiaExtra where idtransazione =0"
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()
            Else
                TblInput = "Select * from PartitaDoppiaExtra where idtransazione=" & N_riga
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            End If

            ' These assignments run before the error handler is set, so an error here leaves the
            ' method as an exception instead of reaching ErroreSalvataggio.
            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd1.Fields("numerotransazione").Value = Nrmov.Text
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("dataFattura").Value = Data.Text
            rrcd1.Fields("idconto").Value = C_Conto

            rrcd1.Fields("idContatto").Value = C_Contatto
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("idsede").Value = Sede_Passaggio

            ' From here on, a field assignment that raises stops the save and the error is shown.
            On Error GoTo ErroreSalvataggio
            rrcd1.Fields("Spunta").Value = .Check1.CheckState

            If Not IsNt(DataFattura.Text) Then
                rrcd1.Fields("DataFattura").Value = DataFattura.Text
            Else
            End If

            If Not IsNt(NumeroFattura.Text) Then
                rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            Else
            End If
            ' Assigned again after the value from Nrmov.Text, so the stored transaction number is
            ' N_transizione. In the same way dataFattura gets Data.Text again after any separate
            ' invoice date.
            rrcd1.Fields("numerotransazione").Value = N_transizione
            rrcd1.Fields("dataTransazione").Value = Data.Text

            rrcd1.Fields("dataFattura").Value = Data.Text


            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza

            If Not IsNt(Importodepositi.Text) Then
                ' FormatNumber rounds to two decimals, so an entry of 12.345 is stored as 12.35.
                ' Empty boxes are stored as a formatted zero.
                rrcd1.Fields("importodepositi").Value = FormatNumber(Importodepositi.Text, 2)
            Else
                rrcd1.Fields("importodepositi").Value = FormatNumber(0, 2)
            End If

            If Not IsNt(Importoprelievi.Text) Then
                rrcd1.Fields("importoprelievi").Value = FormatNumber(Importoprelievi.Text, 2)
            Else
                rrcd1.Fields("importoprelievi").Value = FormatNumber(0, 2)
            End If

            If Not IsNt(Eurodepositi.Text) Then
                rrcd1.Fields("eurodepositi").Value = FormatNumber(.Eurodepositi.Text, 2)
            Else
                rrcd1.Fields("eurodepositi").Value = FormatNumber(0, 2)
            End If
            If Not IsNt(Europrelievi.Text) Then
                rrcd1.Fields("europrelievi").Value = FormatNumber(.Europrelievi.Text, 2)
            Else
                rrcd1.Fields("europrelievi").Value = FormatNumber(0, 2)
            End If


            rrcd1.Fields("Description").Value = C_descrizione
            rrcd1.Fields("Ref_Nr").Value = .Ref_Nr.Text
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogetto").Value = C_Progetto
            rrcd1.Fields("DataReport").Value = .Data_report.Text
            rrcd1.Fields("idsede").Value = Sede_Passaggio

            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("IdGruppo").Value = C_IdGruppo
            ' A failure in F_UsaBadge or in writing Badge is ignored, and the handler is set again
            ' just after.
            On Error Resume Next
            If F_UsaBadge(rrcd1.Fields("idconto").Value) = True And Not IsNt(N_Badge) Then
                rrcd1.Fields("Badge").Value = N_Badge
            End If
            On Error GoTo ErroreSalvataggio

            'inserisco il tasso di cambio
            rrcd1.Fields("TassoCambio").Value = 1
            If .Check3.CheckState <> CheckState.Checked Then
                rrcd1.Fields("definito").Value = 0
            Else
                rrcd1.Fields("definito").Value = True
            End If

            ' The rate is the local total divided by the euro total, rounded to six places. For
            ' example, 1550 local in deposits and 100 euro in deposits give 15.500000. A non-empty
            ' euro total of zero would raise here and go to ErroreSalvataggio.
            If Not IsNt(rrcd1.Fields("eurodepositi").Value + rrcd1.Fields("europrelievi").Value) And Not IsNt(rrcd1.Fields("importodepositi").Value + rrcd1.Fields("importoprelievi").Value) Then
                rrcd1.Fields("TassoCambio").Value = Math.Round((rrcd1.Fields("importodepositi").Value + rrcd1.Fields("importoprelievi").Value) / (rrcd1.Fields("eurodepositi").Value + rrcd1.Fields("europrelievi").Value), 6)
            End If

            rrcd1.Update()
            rrcd1.Close()


            ' Errors from the refresh and the grid reload are ignored, because the row is already
            ' written.
            On Error Resume Next
            Aggiorna()

            Ridimensiona()
            ' The next save uses this value to choose between AddNew and editing a row.
            N_riga = 0
        End With
        Exit Sub
' After the message, any pending edit is cancelled and rrcd1 is closed, so the shared recordset is
' closed again before the next Open.
ErroreSalvataggio:
        MsgBox(Err.Description)
        Errore = True
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
    End Sub

    Private Sub M_Partitadoppia_Extra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'riporto a zero la variabile della testata in originale
        On Error Resume Next
        ' Resets the shared transaction number and badge so the next form does not inherit them;
        ' errors here are ignored.
        N_transizione = 0
        N_Badge = ""
        Back_Form()
    End Sub
    Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importodepositi.Enter
        ' On entry, a value that counts as empty is cleared so typing starts from a blank box.
        If IsNt(Importodepositi.Text) Then Importodepositi.Text = ""
        ' A euro deposit forces the local withdrawal to zero, and a euro withdrawal forces the
        ' local deposit to zero. These use a comma as the decimal separator.
        If Not IsNt(Eurodepositi.Text) Then Importoprelievi.Text = "0,00"
        If Not IsNt(Europrelievi.Text) Then Importodepositi.Text = "0,00"
        With Importodepositi
            ' Selects the whole text so the first key typed replaces it.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importoprelievi.Enter
        If IsNt(Importoprelievi.Text) Then Importoprelievi.Text = ""
        With Importoprelievi
            .Select(0, Len(.Text))
        End With

    End Sub


    Private Sub Ridimensiona()
        ' Any failure while the grid is built is skipped silently, so the grid can be left partly
        ' set up.
        On Error Resume Next

        Stringa_sql = "SELECT "
        ' Column order matters: the code below picks columns by index (0 id, 1–4 text, 5–8
        ' amounts, 9–11 hidden, 12 spunta, 13 badge). Reordering this SELECT breaks that mapping.
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.idtransazione, "
        Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem , "
        Stringa_sql = Stringa_sql & " conti.NomeConto, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.Description, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.Ref_Nr, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.importoDepositi,"
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.importoPrelievi, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.euroDepositi,"
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.euroPrelievi,"
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.DataReport, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.idsede, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.idprogetto, "
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.spunta,"
        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.badge"
        Stringa_sql = Stringa_sql & " FROM "
        ' Left joins keep rows that have no matching account or budget group, and show empty names
        ' for them.
        Stringa_sql = Stringa_sql & " (PartitaDoppiaExtra LEFT JOIN "
        Stringa_sql = Stringa_sql & " Conti ON PartitaDoppiaExtra.IDConto = Conti.IdConto) "
        Stringa_sql = Stringa_sql & " left JOIN gruppicoge ON PartitaDoppiaExtra.idGruppo =  "
        Stringa_sql = Stringa_sql & " gruppicoge.IDGruppo    "
        Stringa_sql = Stringa_sql & " where "

        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.NumeroTransazione=" & N_transizione
        Stringa_sql = Stringa_sql & " and "

        Stringa_sql = Stringa_sql & " PartitaDoppiaExtra.idsede=" & Sede_Passaggio

        ' Filters on Id_Progetto, while Salvataggio writes C_ProgettoRendiconto, so a saved row
        ' appears only when the two match.
        Stringa_sql = Stringa_sql & " and idprogettorendiconto = " & Id_Progetto

        ' Apri_Cs must open cs before the command is created from it.
        Apri_Cs()

        Dim RecordsetTemp = New DataTable()
        Command = cs.CreateCommand()
        Command.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command.CommandText

        RecordsetTemp.Clear()


        ' The reader is used up in one Load, and the command is disposed before cs is closed by
        ' Cs_close.
        RecordsetTemp.Load(Command.ExecuteReader)
        Command.Dispose()


        DataGrid1.InitializeLifetimeService()
        Dim bm = New BindingSource(RecordsetTemp, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bm

        If DataGrid1.DataSource IsNot Nothing Then
            For Each colonna As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell, which adds a
                ' filter to every column.
                colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(colonna.HeaderCell)
                colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19


        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        With Me.DataGrid1
            ' Hides the id column; column 12 is not touched, so it keeps its default visibility.
            .Columns.Item(0).Visible = False
            .Columns.Item(1).HeaderText = "Budget Item"
            .Columns.Item(1).Width = 100
            .Columns.Item(2).HeaderText = "Conto"
            .Columns.Item(2).Width = 300
            .Columns.Item(3).HeaderText = "Descrizione"
            .Columns.Item(3).Width = 300
            .Columns.Item(4).HeaderText = "Ref_Nr"
            .Columns.Item(4).Width = 150
            .Columns.Item(5).HeaderText = "DARE"
            .Columns.Item(5).HeaderText = "DARE"

            .Columns.Item(6).HeaderText = "AVERE"

            .Columns.Item(7).HeaderText = "€ DARE"
            .Columns.Item(8).HeaderText = "€ AVERE"

            .Columns.Item(6).Visible = True
            .Columns.Item(9).Visible = False
            .Columns.Item(10).Visible = False
            .Columns.Item(11).Visible = False
            .Columns.Item(13).Visible = True


            For i = 0 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next
            ' Columns 5 to 8 are the four amount columns, shown with two decimals and thousands
            ' separators, aligned right.
            For i = 5 To 8
                .Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns.Item(i).Width = 100
                .Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
        End With

        TraduciPFormsCondDG_14.TraduciFormDataGrid_M_Partitadoppia_Extra()


        On Error Resume Next
        ' Clears the default selection of the first row; on an empty grid this raises and is
        ' skipped.
        DataGrid1.Rows.Item(0).Selected = False


        ' When a saved position exists, the grid scrolls to PosStart1 and selects the row at
        ' PosDgv1. An index beyond the reloaded rows fails silently.
        If Not IsNt(PosDgv1) Then

            Me.DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1

            DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

            DataGrid1.Rows.Item(0).Selected = False

            DataGrid1.Rows.Item(PosDgv1).Selected = True
        End If

        ' Called after the grid is reloaded, so it sees the rows just loaded.
        Calcola_balance()

    End Sub
End Class
