' Windows form that lists the rows of a per-PC temporary ledger table and loads one of them for
' splitting expenses among projects. Ridimensiona picks euro or other-currency amount columns from
' C_Valuta, loads the query into DataGrid1 with filterable headers, formats the columns by
' position and restores the previous scroll and selection. Visualizza reads the grid's current row
' back from the same table through the ADODB connection cn. It fills either the editing controls
' or the "Origine" fields, then loads DataCombo3 with the account groups posted in PartitaDoppia
' for that transaction. Prepara_inserimento and Visualizza share form-level state (N_riga,
' C_Conto, C_IdGruppo and others) that later steps read, and Visualizza relies on the grid having
' been filled by Ridimensiona first.
Partial Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    Private Sub Ridimensiona()
        On Error Resume Next

        ' Code 1001 takes the euroDepositi/euroPrelievi columns; any other value takes
        ' ImportoDepositi/ImportoPrelievi. Both queries return the same 15 columns in the same
        ' order, so the index-based layout code below serves both.
        If C_Valuta = 1001 Then
            Label21.Text = "Ripartizione spese tra i progetti  -  €"

            ' The table name is TempLgg followed by the PC name, so each machine reads its own
            ' copy. Column positions matter: 0 IDTransazione, 7 and 8 the amounts, 11 and 12 the
            ' two project titles, 13 and 14 the reversal fields.
            Stringa_sql = "SELECT TempLgg" & ApriDbSede.NomePc & ".IDTransazione,  "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem  +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".euroDepositi, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".euroPrelievi, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLgg" & ApriDbSede.NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLgg" & ApriDbSede.NomePc & ".idsedestorno "

            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " templgg" & ApriDbSede.NomePc
            ' LEFT JOINs keep every temporary row even when the account, project or group is
            ' missing; those fields then come back null. Progetti is joined twice: PR through the
            ' row's IdProgettoRendiconto, the unaliased copy through the account's IdProgetto.
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLgg" & ApriDbSede.NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLgg" & ApriDbSede.NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLgg" & ApriDbSede.NomePc & ".idGruppo = gruppicoge.IDGruppo"


        Else
            Label21.Text = "Ripartizione spese tra i progetti  - Valute diverse da €"


            Stringa_sql = "SELECT "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".IDTransazione, "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".ImportoDepositi, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".ImportoPrelievi, "
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLgg" & ApriDbSede.NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLgg" & ApriDbSede.NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLgg" & ApriDbSede.NomePc & ".idsedestorno "

            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " templgg" & ApriDbSede.NomePc
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLgg" & ApriDbSede.NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLgg" & ApriDbSede.NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLgg" & ApriDbSede.NomePc & ".idGruppo = gruppicoge.IDGruppo"


        End If

        ' Apri_Cs must leave cs open here, because the command is created on it next.
        Call Apri_Cs()


        Dim dt As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command01.CommandText

        dt.Clear()
        ' Load reads the whole result set into memory, so the grid keeps its rows after the
        ' connection is closed further down.
        dt.Load(Command01.ExecuteReader())
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(dt, Nothing)


        ' The grid is writable only while the header cells are swapped. Each column gets an
        ' auto-filter header wrapping its original header cell.
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then

            For Each col As DataGridViewColumn In DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If


        DataGrid1.RowTemplate.Height = 19

        ' Closing here is safe for the display because the BindingSource points at the in-memory
        ' DataTable, not at the reader.
        Call Cs_close(cs, Command01)

        DataGrid1.ReadOnly = True

        ' If the query returns fewer columns than the indexes used below, the failing lines are
        ' skipped rather than stopping the layout.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i


        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Conto"
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).HeaderText = "Budget Item"
        DataGrid1.Columns(2).Width = 280

        DataGrid1.Columns(3).HeaderText = "Nr.Reg."
        DataGrid1.Columns(3).Width = 80

        DataGrid1.Columns(4).HeaderText = "Ref_Nr"
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Width = 60
        ' Column 7 is the deposit amount and column 8 the withdrawal amount, in whichever currency
        ' the query selected.
        DataGrid1.Columns(7).HeaderText = "DARE"

        DataGrid1.Columns(8).HeaderText = "AVERE"

        DataGrid1.Columns(9).Width = 80
        DataGrid1.Columns(10).Width = 80
        DataGrid1.Columns(11).Width = 100
        DataGrid1.Columns(12).Width = 100
        ' Column 11 comes from PR (the row's own project), column 12 from the project linked to
        ' the account.
        DataGrid1.Columns(11).HeaderText = "Prog. Competenza"
        DataGrid1.Columns(12).HeaderText = "Prog. Movimentato"


        For i = 7 To 8

            ' Two-decimal format with grouping in the current culture, e.g. 1234.5 shows as
            ' 1.234,50 under Italian settings.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 75
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' With 15 columns this hides indexes 13 and 14, the reversal fields. They stay in the
        ' grid, so Visualizza can still read NumeroTransazioneStorno by name.
        For i = DataGrid1.Columns.Count - 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i


        On Error Resume Next
        ' Clears the default first-row selection so only the PosDgv1 row ends up selected, after
        ' scrolling to PosStart1. On an empty grid Rows(0) fails, and the error is skipped.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        ' Runs after every header text above is set, so its changes to the grid are not
        ' overwritten.
        Call TraduciFormDataGrid_m_RipartisciCor()

    End Sub


    Private Sub Prepara_inserimento()

        ' After Azzera clears the controls, the row id, account and group are zeroed so values
        ' loaded by Visualizza do not carry into a new entry.
        Call Azzera()

        N_riga = 0
        C_Conto = 0
        C_IdGruppo = 0


        DcProgetto.Focus()


    End Sub


    Private Sub Visualizza()
        Dim Registro As New ADODB.Recordset
        ' Nothing can be read when the grid has no rows.
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub

        End If
        ' Every value from a previously viewed row is reset before the current one is read.
        N_riga = 0

        Id_Transazione = 0

        DataOrigine.Text = ""
        DatareportOrigine.Text = ""
        DescrizioneOrigine.Text = ""
        DareOrigine = CDec(0)
        AvereOrigine = CDec(0)
        N_rigaStorno = 0




        ' Reads by column name, so this does not depend on the column being visible.
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroTransazione").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroTransazioneStorno").Value Then

            N_riga = 0 ' il primo mi server per trovare le righe della ripartizione basta che esista l'idtransazione dello storno

        End If
        If IsNt(N_riga) Then
            Exit Sub
        End If
        ' Uses the connection cn and a keyset cursor with pessimistic locking, unlike the cs
        ' connection Ridimensiona uses for the grid. The WHERE clause is on idtransazione, so at
        ' most the selected row is expected.
        Registro.Open("Select * from TempLgg" & ApriDbSede.NomePc & " where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The same comparison as the one on the grid row: when the numbers differ, the editing
        ' controls are filled; when they are equal, the row is treated as a reversal and only the
        ' "Origine" fields are filled.
        If Not Registro.Fields("numerotransazione").Value = Registro.Fields("NumeroTransazioneStorno").Value Then

            C_Contatto = 0
            ' idprogettoadmin is stored in C_Contatto and looked up in contatti to show a company
            ' name.
            If Not IsNt(Registro.Fields("idprogettoadmin").Value) Then
                C_Contatto = Registro.Fields("idprogettoadmin").Value
            End If

            If Not IsNt(C_Contatto) Then

                DataCombo2.Text = (CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto))

            End If
            If Not IsNt(Registro.Fields("IdAutonumber").Value) Then
                Id_Transazione = Registro.Fields("IdAutonumber").Value
            End If
            If Not IsNt(Registro.Fields("Description").Value) Then
                Text1.Text = Registro.Fields("Description").Value
            End If
            If Not IsNt(Registro.Fields("idprogetto").Value) Then
                C_Progetto = Registro.Fields("idprogetto").Value

                ' Read only when idprogetto passes the check. The combo shows the rendiconto
                ' project's title, not idprogetto's.
                C_ProgettoRendiconto = Registro.Fields("idprogettorendiconto").Value
                DcProgetto.Text = (CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto))


            End If

            If Not IsNt(Registro.Fields("idsedeamm").Value) Then
                C_SedeAmm = Registro.Fields("idsedeamm").Value
                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = (CaricaValore("elencosedi", "città", "idsede", C_SedeAmm))
                End If
            End If
            If Not IsNt(Registro.Fields("idsedecompetenza").Value) Then
                C_SedeC = Registro.Fields("idsedecompetenza").Value
                If Not IsNt(C_SedeC) Then
                    ComboSede.Text = (CaricaValore("elencosedi", "città", "idsede", C_SedeC))

                End If
            End If
            ' The DcBItem list is reloaded before its text is set just below.
            CaricaDcBItem()
            If Not IsNt(Registro.Fields("idconto").Value) Then
                C_Conto = Registro.Fields("idconto").Value
                With DcBItem

                    ' Same concatenation as the NomeConto column of the grid query, so the text
                    ' matches the grid.
                    .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)

                End With
            Else
                C_Conto = 0
                DcBItem.Text = ""

            End If
            If Not IsNt(Registro.Fields("Badge").Value) Then

                N_Badge = Registro.Fields("Badge").Value

            End If

            If Not IsNt(Registro.Fields("IdGruppo").Value) Then

                C_IdGruppo = Registro.Fields("IdGruppo").Value

            End If

            ' Lets a null or invalid date leave the previous text instead of raising.
            On Error Resume Next


            Data.Text = Registro.Fields("dataTransazione").Value
            Data_report.Text = Registro.Fields("DataReport").Value
            ' If the account's linked project differs from the rendiconto project, C_Conto is
            ' cleared unless the linked value is 10000001. C_Conto feeds the idconto filter of the
            ' group query below, so clearing it changes which groups are listed.
            If Not C_ProgettoRendiconto = Progetto_Collegato(C_Conto) Then
                If Not Progetto_Collegato(C_Conto) = 10000001 Then

                    C_Conto = 0

                End If

            End If


            Dim ImportoOrigine As Double
            ' Net is deposits minus withdrawals: deposit 0 and withdrawal 150 give -150, shown as
            ' -150.00. These are the Importo columns whatever C_Valuta is.
            ImportoOrigine = Registro.Fields("importodepositi").Value - Registro.Fields("importoprelievi").Value

            Importo.Text = FormatNumber(ImportoOrigine, 2)
            DcProgetto.Focus()
        Else
            ' In this branch IdAutonumber is read without the null check used in the other branch.
            Id_Transazione = Registro.Fields("IdAutonumber").Value

            C_Contatto = 0
            If Not IsNt(C_Contatto) Then

                DataCombo2.Text = (CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto))

            End If


            If Not IsNt(Registro.Fields("Description").Value) Then
                DescrizioneOrigine.Text = Registro.Fields("Description").Value

            End If
            If Not IsNt(Registro.Fields("idprogetto").Value) Then
                C_progettoOrigine = Registro.Fields("idprogetto").Value

                C_progettorendicontoOrigine = Registro.Fields("idprogettorendiconto").Value

            End If

            If Not IsNt(Registro.Fields("idsedeamm").Value) Then
                C_sedeAmmOrigine = Registro.Fields("idsedeamm").Value
                If Not IsNt(C_sedeAmmOrigine) Then
                    sedeAmmOriginale.Text = (CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine))
                End If
            End If


            If Not IsNt(Registro.Fields("idconto").Value) Then
                C_ContoOrigine = Registro.Fields("idconto").Value
                With DataCombo1

                    .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoOrigine)

                End With
            Else
                C_ContoOrigine = 0
                DcBItem.Text = ""

            End If
            If Not IsNt(Registro.Fields("Badge").Value) Then

                N_Badge = Registro.Fields("Badge").Value

            End If

            If Not IsNt(Registro.Fields("IdGruppo").Value) Then

                C_IdGruppoOrigine = Registro.Fields("IdGruppo").Value

            End If

            DcProgetto.Focus()

            Dim ImportoOrigine As Double
            ' Reversed sign compared with the other branch: the same 0 / 150 row gives 150, stored
            ' in AvereOrigine.
            ImportoOrigine = Registro.Fields("importoprelievi").Value - Registro.Fields("importodepositi").Value

            AvereOrigine = FormatNumber(ImportoOrigine, 2)

            DataOrigine.Focus()

        End If

        ' Lists each account group once (GROUP BY) that is posted in PartitaDoppia for this
        ' transaction and sede, leaving out idmacro 2 and 3. Registro must still be open here,
        ' because its fields are read while the text is built.
        sql = "SELECT gruppicoge.idgruppo ,"
        sql = sql & vbCrLf & " gruppicoge.dettagli  "

        sql = sql & vbCrLf & " FROM PartitaDoppia  "
        sql = sql & vbCrLf & " inner join  gruppicoge on PartitaDoppia.IdGruppo= gruppicoge.IDgruppo "
        sql = sql & vbCrLf & " WHERE  "
        sql = sql & vbCrLf & " ("
        ' When Controlla_BustaPaga is true, groups of transaction N_transizioneRipartita at
        ' Sede_PassaggioRipartita are ORed into the same list.
        If Controlla_BustaPaga Then
            sql = sql & vbCrLf & " ( numerotransazione = "
            sql = sql & N_transizioneRipartita
            sql = sql & vbCrLf & " and idsede = "
            sql = sql & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " OR  "
        End If
        sql = sql & vbCrLf & " ( numerotransazione = "
        sql = sql & Registro.Fields("numerotransazione").Value
        sql = sql & vbCrLf & " and idsede = " & Registro.Fields("IdSede").Value
        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " and idconto= " & C_Conto
        End If
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and not idmacro between 2 and 3  "

        sql = sql & vbCrLf & " group BY  "
        sql = sql & vbCrLf & " gruppicoge.IDgruppo,  gruppicoge.dettagli"
        sql = sql & vbCrLf & " ORDER BY gruppicoge.dettagli "

        Registro.Close()


        ' DataCombo3 shows dettagli and holds idgruppo. Its text is then set from C_IdGruppo,
        ' which the reversal branch does not assign, so there it keeps its earlier value.
        CaricaCB(DataCombo3, sql, "dettagli", "idgruppo")


        With DataCombo3

            .Text = CaricaValore("gruppicoge", "dettagli ", "idgruppo", C_IdGruppo)


        End With

    End Sub


End Class
