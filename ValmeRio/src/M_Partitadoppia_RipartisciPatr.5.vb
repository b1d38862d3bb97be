' Splits an amount from a source account across projects. Ridimensiona sums the source account's
' partitadoppia balances per project, site and admin site, and shows them in DataGrid2.
' Salvataggio checks the entry fields and writes one row into the per-machine table TempLgg plus
' NomePc, then calls RidimensionaTemp. Salvataggio reports failure only by setting the shared
' Errore flag and sometimes focusing a control, so callers must check Errore afterwards. Closing
' the form resets the shared project and transaction ids to 0 before calling Back_Form.
Imports System.Data.SqlClient
Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

#Region "varie"

    Private Sub Salvataggio()
        ' When only the competence site is set, it is copied to the admin site and its city is
        ' looked up in elencosedi for the combo. Errore is still set and the save stops, so the
        ' user must save again; the next attempt passes this check.
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            Errore = True
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Funzioni.UsaSedeAmm Then ComboSedeAmm.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            Errore = True
            ' The admin combo gets focus only when Funzioni.UsaSedeAmm is on; otherwise the user
            ' is sent to the competence site combo.
            If Funzioni.UsaSedeAmm Then ComboSedeAmm.Focus() Else ComboSede.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoOrigine) Then
            Errore = True
            Exit Sub
        End If

        If IsNt(C_descrizione) Then
            Errore = True
            Description.Focus()
            Exit Sub
        End If

        ' A missing group for the source account means the account cannot be used here, so the
        ' user is warned.
        If IsNt(C_IdGruppoOrigine) Then
            Errore = True
            MsgBox(S_WarnNonCompatibile)
            Exit Sub
        End If

        ' Both dates must parse, because later steps apply CDate to them. This check shows no
        ' message and only sets Errore.
        If Not IsDate(Data.Text) Then
            Errore = True
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Errore = True
            Exit Sub
        End If
        If IsNt(C_ContoOrigine) Then
            Errore = True
            MsgBox(S_MancaConto)
            Exit Sub
        End If

        If IsNt(C_SedeC) Then
            Errore = True
            ComboSede.Focus()
            Exit Sub
        End If

        ' Project ids above 10000000 take their competence site from Sede_progetto. This runs
        ' after the site check at 52 and overwrites the chosen site; for example, project 10000005
        ' gives Sede_progetto(10000005).
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000000 Then C_SedeC = Sede_progetto(C_ProgettoRendiconto)


        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Data.Focus()
            Exit Sub
        End If

        ' The comparison ignores case, so "Euro" and "EURO" both give 1001. The code treats 1001
        ' as euro here and also in Ridimensiona.
        If LCase(ValutaOrigine.Text) <> "euro" Then
            C_Valuta = F_Valuta(ValutaOrigine.Text)
        Else
            C_Valuta = 1001
        End If


        ' With no N_riga a new row is added. Otherwise the row whose IDTransazione equals N_riga
        ' is edited in place, and MoveFirst expects that row to exist.
        If IsNt(N_riga) Then
            TblInput = "Select * from TempLgg" & NomePc & " "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            TblInput = "Select * from TempLgg" & NomePc & " where IDTransazione=" & N_riga
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If


        rrcd1.Fields("idsedeamm").Value = C_SedeAmm
        rrcd1.Fields("idsedecompetenza").Value = C_SedeC
        rrcd1.Fields("numerotransazione").Value = 0
        rrcd1.Fields("dataTransazione").Value = Data.Text
        rrcd1.Fields("idconto").Value = C_ContoOrigine
        rrcd1.Fields("IdGruppo").Value = C_IdGruppoOrigine
        rrcd1.Fields("idContatto").Value = C_contattoOrigine
        rrcd1.Fields("idprogettoadmin").Value = C_Contatto
        rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        ' The linked project is derived from the account id that was just written to the row.
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Fields("idsede").Value = Sede_PassaggioRipartita
        rrcd1.Fields("IdValuta").Value = C_Valuta

        ' The entered amount always goes into the deposits column, with withdrawals set to 0. For
        ' euro the same value is copied to the euro columns. For other currencies each column is
        ' converted at the DatareportOrigine date.
        If C_Valuta = 1001 Then
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text(), 2)
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("eurodepositi").Value = FormatNumber(Importo.Text(), 2)
            rrcd1.Fields("europrelievi").Value = 0
        Else
            rrcd1.Fields("importodepositi").Value = FormatNumber(Importo.Text(), 2)
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("europrelievi").Value = F_CambioInforEuro((rrcd1.Fields("importoprelievi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
            rrcd1.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd1.Fields("importodepositi").Value), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
        End If

        ' A negative value is moved to the opposite column as a positive one. For example, an
        ' amount of -50 euro gives eurodepositi -50, which becomes europrelievi 50 and
        ' eurodepositi 0. The original-currency pair is handled the same way below.
        If rrcd1.Fields("europrelievi").Value < 0 Then
            rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If rrcd1.Fields("eurodepositi").Value < 0 Then
            rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If rrcd1.Fields("importoprelievi").Value < 0 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("importoprelievi").Value * -1
            rrcd1.Fields("importoprelievi").Value = 0
        End If

        If rrcd1.Fields("importodepositi").Value < 0 Then
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("importodepositi").Value * -1
            rrcd1.Fields("importodepositi").Value = 0
        End If

        rrcd1.Fields("Description").Value = C_descrizione
        rrcd1.Fields("DataReport").Value = Data_report.Text
        ' Update writes the new or edited row. Close releases the pessimistically locked
        ' recordset, so rrcd1 can be opened again on the next save.
        rrcd1.Update()
        rrcd1.Close()
        RidimensionaTemp()
    End Sub
    ''' <summary>
    ''' Errors are ignored so that resetting the shared ids and calling Back_Form cannot stop the
    ''' form from closing.
    ''' </summary>
    Private Sub M_Partitadoppia_RipartisciPatr_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed 'tasto X
        On Error Resume Next
        Id_Progetto = 0
        C_Progetto = 0
        Id_Transazione = 0

        Back_Form()
    End Sub

    Private Sub Ridimensiona()
        On Error GoTo ErrorHandlerM
        ' With C_ValutaOrigine 1001 the balance is summed from the euro columns; otherwise it uses
        ' the original-currency columns. Both branches return the same columns in the same order,
        ' so the grid setup below works for either.
        If C_ValutaOrigine = 1001 Then
            Label21.Text = "Ripartizione importo ai progetti - Euro"
            Stringa_sql = "SELECT "

            ' A constant 0 fills the first column, which is hidden later.
            Stringa_sql = Stringa_sql & " 0 as IDTransazione,  "
            Stringa_sql = Stringa_sql & " Progetti.titolobreve, "
            Stringa_sql = Stringa_sql & " B.città as Sede, " 'aggiunta del 31/1/7
            Stringa_sql = Stringa_sql & " C.città as SedeAmm, " 'aggiunta del 6/3/8
            Stringa_sql = Stringa_sql & " sum (partitadoppia.euroDepositi- partitadoppia.euroPrelievi) as saldo, "

            Stringa_sql = Stringa_sql & " partitadoppia.idprogettorendiconto,"
            Stringa_sql = Stringa_sql & " partitadoppia.idsedecompetenza,"
            Stringa_sql = Stringa_sql & " partitadoppia.idsedeamm"
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " partitadoppia "
            ' The LEFT JOIN keeps movements whose project is not in progetti, with a null title.
            ' The INNER JOINs drop movements whose sites or account have no match.
            Stringa_sql = Stringa_sql & " LEFT JOIN progetti ON partitadoppia.IDprogettorendiconto = progetti.id "
            Stringa_sql = Stringa_sql & " INNER JOIN elencosedi B ON partitadoppia.idsedecompetenza = B.IDsede"
            Stringa_sql = Stringa_sql & " INNER JOIN elencosedi C ON partitadoppia.idsedeamm = C.IDsede"
            Stringa_sql = Stringa_sql & " INNER JOIN conti D ON partitadoppia.idconto = D.IDconto"
        Else
            Label21.Text = "Ripartizione importo ai progetti - Importi in Valuta"
            Stringa_sql = "SELECT "

            Stringa_sql = Stringa_sql & " 0 as IDTransazione,  "
            Stringa_sql = Stringa_sql & " Progetti.titolobreve, "
            Stringa_sql = Stringa_sql & " B.città as Sede, " 'aggiunta del 31/1/7
            Stringa_sql = Stringa_sql & " C.città as SedeAmm, " 'aggiunta del 6/3/8
            Stringa_sql = Stringa_sql & " sum (partitadoppia.importoDepositi- partitadoppia.importoPrelievi) as saldo, "


            Stringa_sql = Stringa_sql & " partitadoppia.idprogettorendiconto,"
            Stringa_sql = Stringa_sql & " partitadoppia.idsedecompetenza,"
            Stringa_sql = Stringa_sql & " partitadoppia.idsedeamm"
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " partitadoppia "
            Stringa_sql = Stringa_sql & " LEFT JOIN progetti ON partitadoppia.IDprogettorendiconto = progetti.id "
            Stringa_sql = Stringa_sql & " INNER JOIN elencosedi B ON partitadoppia.idsedecompetenza = B.IDsede"
            Stringa_sql = Stringa_sql & " INNER JOIN elencosedi C ON partitadoppia.idsedeamm = C.IDsede"
            Stringa_sql = Stringa_sql & " INNER JOIN conti D ON partitadoppia.idconto = D.IDconto"

        End If

        Stringa_sql = Stringa_sql & "  where "

        Stringa_sql = Stringa_sql & " partitadoppia.idconto=" & C_ContoOrigine

        ' Only movements strictly before the origin date count toward each balance.
        Stringa_sql = Stringa_sql & " and datatransazione < " & MinoreStringaData(CDate(DataOrigine.Text))


        ' This leaves out the source project. Under SQL null logic it also leaves out rows whose
        ' idprogettorendiconto is null.
        Stringa_sql = Stringa_sql & " and not partitadoppia.idprogettorendiconto=" & C_progettoOrigine
        ' The contact filter is added only when a source contact is set.
        If Not IsNt(C_contattoOrigine) Then
            Stringa_sql = Stringa_sql & " and  partitadoppia.idcontatto=" & C_contattoOrigine
        End If

        ' Only accounts whose idmastro is 2 or 3 (inclusive) are summed.
        Stringa_sql = Stringa_sql & " and D.idmastro between 2 and 3"


        ' Grouping on every non-summed column gives one balance row per project, competence site
        ' and admin site.
        Stringa_sql = Stringa_sql & " Group by"

        Stringa_sql = Stringa_sql & " Progetti.titolobreve, "
        Stringa_sql = Stringa_sql & " B.città , "
        Stringa_sql = Stringa_sql & " C.città, "

        Stringa_sql = Stringa_sql & " partitadoppia.idprogettorendiconto,"
        Stringa_sql = Stringa_sql & " partitadoppia.idsedecompetenza,"
        Stringa_sql = Stringa_sql & " partitadoppia.idsedeamm"


        Stringa_sql = Stringa_sql & " order by"
        Stringa_sql = Stringa_sql & " Progetti.titolobreve, "
        Stringa_sql = Stringa_sql & " B.città, "
        Stringa_sql = Stringa_sql & " C.città"
        Apri_Cs()

        Dim tabella As New DataTable
        Command02 = cs.CreateCommand()

        Command02.CommandText = Stringa_sql
        ' The query text is kept in StringaExportDataGrid2 so the grid contents can be rebuilt
        ' elsewhere.
        StringaExportDataGrid2 = Command02.CommandText

        tabella.Clear()

        tabella.Load(Command02.ExecuteReader())

        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()


        Dim BindingSource1 As New BindingSource(tabella, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BindingSource1

        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, and a fixed pixel font is
                ' applied to every column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19

        ' The connection is closed once the data is loaded; the grid stays filled because it is
        ' bound to the DataTable in memory.
        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True

        ' Column indexes follow the SELECT order: 0 is the placeholder id, 1 to 3 are the names, 4
        ' is the balance, and 5 onward are the raw ids, which are hidden.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Progetto"
        DataGrid2.Columns(1).Width = 170
        DataGrid2.Columns(2).HeaderText = "Sede"
        DataGrid2.Columns(2).Width = 120
        DataGrid2.Columns(3).HeaderText = "Sede Amm."
        DataGrid2.Columns(3).Width = 120
        DataGrid2.Columns(4).HeaderText = "Saldo"

        For i = 4 To 4
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        For i = 5 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
        ' From here on, errors are skipped. A saved position that no longer fits the new row count
        ' therefore leaves the selection unchanged instead of raising an error.
        On Error Resume Next
        If Not IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True

        End If


        TraduciFormDataGrid_M_Partitadoppia_RipartisciPatr()

        Exit Sub
' The error message is shown and execution resumes at the next statement, so the rest of the grid
' setup still runs after a failed step.
ErrorHandlerM:
        MsgBox(Err.Description)
        Resume Next
    End Sub
#End Region

End Class
