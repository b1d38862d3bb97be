' Loads one asset row from the cespiti table into the form's controls, saves those controls back
' to the same row, and shows the asset's amortisation rows from CespitiAmmortamenti in DataGrid1.
' Visualizza reads the row into text boxes and the C_ code fields, turns each code into display
' text through CaricaValore, recomputes the amount and euro value and picks an acquisition
' procedure. Salvataggio writes the same fields back, adding the row when none exists.
' Ridimensiona rebuilds the grid for Id_Cespite, VisualizzaAmm copies the current grid row into
' the amortisation controls and Azzera clears them. Id_Cespite, Sede_Passaggio and the C_ fields
' are form state shared by all of these, so Salvataggio stores whatever values they hold when it
' runs.
Partial Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    Private Sub Salvataggio()
        On Error GoTo errorpath
        ' Without an asset id nothing is opened or written.
        If IsNt(Id_Cespite) = True Then Exit Sub

        With rrcd1
            ' Cursor type 2 with lock type 3 gives an updatable ADO recordset, which the AddNew
            ' and Update below need.
            .Open("select * from cespiti where idcespite = " & Id_Cespite, cn, 2, 3)
            ' No matching row leaves the recordset at EOF, so a new record is appended; idcespite
            ' is set explicitly below so the new row can be found again by the same query.
            If .EOF Then .AddNew()
            .fields("numerotransazione").Value = N_pn.Text
            .fields("dataTransazione").value = DataTransazione.Text
            ' Sede_Passaggio is also changed by Visualizza, Azzera and VisualizzaAmm, so the
            ' stored site is whichever of them ran last.
            .fields("idsede").value = Sede_Passaggio   '----- Numero della Sede nella tabella "ElencoSedi"
            .fields("idorigine").Value = C_Stato
            .fields("IdField").Value = C_SedeAmm
            .fields("DataInizioProcedura").Value = DataInProcedura.Text
            .fields("DataAcquisto").Value = DataAcquisto.Text
            .fields("DataInstallazione").Value = DataInstallazione.Text
            .fields("NumeroFattura").Value = NumeroFattura.Text
            .fields("idprogetto").Value = C_Progetto
            .fields("idconto").Value = C_Conto
            .fields("idContatto").Value = C_Contatto
            .fields("Marca").Value = Marca.Text
            .fields("descrizione").Value = Descrizione.Text
            .fields("IdValuta").Value = C_Valuta
            .fields("PrezzoUnitario").Value = Prezzo.Text
            .fields("quantità").Value = Quantita.Text
            .fields("QuotaAmm").Value = QuotaAmm.Text
            .fields("QuotaAmmAcc").Value = QuotaAmmAcc.Text
            .fields("importo").Value = Importo.Text
            .fields("Euro").Value = Euro.Text
            .fields("idfondo").Value = C_ContoFondo
            .fields("idcquota").Value = C_ContoQuota
            .fields("idcondizioni").Value = C_Conservazione
            .fields("Titolo").Value = Titolo.Text
            .fields("idcespite").value = Id_Cespite
            .Update()
            .Close()
        End With

        Exit Sub
errorpath:
        ' A pending edit is cancelled before closing, so rrcd1, which Visualizza reopens, is not
        ' left open or half-modified; nothing is saved and only a numbered message is shown.
        If rrcd1.State <> 0 Then
            If rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        MsgBox("Contattare Assistenza. 1039")
    End Sub

    Private Sub Ridimensiona()
        On Error GoTo errorpath
        '------------------------------------------------------------  DataGrid riporti singoli Valori  ------------------------------------------

        sql = " Select     "
        ' The formatting block below addresses columns by position 0 to 10, so adding or moving a
        ' selected column puts widths and headers on the wrong data.
        sql = sql & vbCrLf & " A.IdAutonumber"
        sql = sql & vbCrLf & " , A.DataTransazione "
        sql = sql & vbCrLf & " , A.numerotransazione"
        ' The amortisation row's site comes from A.idsede; the asset's own site comes from
        ' C.idfield through the second elencosedi alias EE and is later titled Field.
        sql = sql & vbCrLf & " , E.Città as sede"
        sql = sql & vbCrLf & " , A.DataInizio "
        sql = sql & vbCrLf & " , A.DataFine "
        sql = sql & vbCrLf & " , V.descrizione as Curr"
        sql = sql & vbCrLf & " , A.Importo as ResiduoAnno"
        sql = sql & vbCrLf & " , A.Euro  as ResiduoAnnoEuro"
        sql = sql & vbCrLf & " , P.titolobreve"
        sql = sql & vbCrLf & " , EE.Città"
        sql = sql & vbCrLf & " , C.idfield"
        sql = sql & vbCrLf & " , A.IdCespite"
        sql = sql & vbCrLf & " , A.IdValuta "
        ' The amortisation account is exposed as idfondo, the name VisualizzaAmm reads into
        ' C_ContoFondoAmm.
        sql = sql & vbCrLf & " , A.idconto   as idfondo"
        sql = sql & vbCrLf & " , A.IDCQuota"
        sql = sql & vbCrLf & " , A.idprogetto "
        sql = sql & vbCrLf & " , A.IDCondizioni "
        sql = sql & vbCrLf & " , A.idsede "
        sql = sql & vbCrLf & "  from CespitiAmmortamenti A"
        ' The inner join drops amortisation rows whose asset is missing; the left joins keep rows
        ' with no site, currency or project, showing blanks there.
        sql = sql & vbCrLf & " INNER JOIN Cespiti C on C.idcespite=A.IdCespite"
        sql = sql & vbCrLf & " Left join elencosedi E on e.idsede = A.idsede"
        sql = sql & vbCrLf & " Left join elencosedi EE on ee.idsede = C.idfield"
        sql = sql & vbCrLf & " Left join Valute V on v.id=A.IdValuta"
        sql = sql & vbCrLf & " Left join progetti P on p.id=A.idprogetto"
        sql = sql & vbCrLf & " where a.idcespite = " & Id_Cespite
        sql = sql & vbCrLf & " Order by"
        sql = sql & vbCrLf & "  A.DataTransazione "
        sql = sql & vbCrLf & " , A.numerotransazione"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " , A.DataInizio "
        sql = sql & vbCrLf & " , A.DataFine "
        sql = sql & vbCrLf & " , V.descrizione"
        sql = sql & vbCrLf & " , A.Importo"
        sql = sql & vbCrLf & " , A.Euro"
        sql = sql & vbCrLf & " , P.titolobreve"
        sql = sql & vbCrLf & " , EE.Città"

        Apri_Cs()

        Dim Dt1 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText

        Dt1.Clear()
        ' Load reads every row into Dt1, so the grid keeps its data after the reader and
        ' connection are closed by Cs_close.
        Dt1.Load(Command.ExecuteReader)

        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim Bs1 As New BindingSource(Dt1, Nothing)

        DataGrid1.ReadOnly = False                         ' permette l'inserimento e le modifiche
        DataGrid1.DataSource = Bs1
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19                 'Altezza righe

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True                         'impedisce l'inserimento e le modifiche

        '---- Qui vanno inseriti comandi che devono essere avviati indpendentemente
        '     da eventuali errori

        On Error Resume Next

        '---- vado a rendere Readonly le colonne.
        With DataGrid1
            ' Errors are ignored from here, so a statement that fails, such as an index past the
            ' last column, is skipped and the remaining formatting still runs.
            For i = 0 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next

            ' IdAutonumber is hidden but still read by name in VisualizzaAmm.
            .Columns(0).Visible = False

            .Columns(1).Width = 90
            .Columns(2).Width = 90
            .Columns(3).Width = 120
            .Columns(3).HeaderText() = "Sede"
            .Columns(4).Width = 90
            .Columns(5).Width = 90
            .Columns(6).Width = 45
            ' Columns 7 and 8 are ResiduoAnno and ResiduoAnnoEuro, right-aligned as amounts.
            For i = 7 To 8
                .Columns(i).Width = 100
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            .Columns(7).HeaderText() = " Quota "
            .Columns(8).HeaderText() = "Quota €"
            .Columns(9).Width = 130
            .Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(9).HeaderText() = "Progetto"
            .Columns(10).Width = 100
            .Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(10).HeaderText() = "Field"

            ' Columns 11 onward carry ids that stay hidden but are read by name in VisualizzaAmm.
            For i = 11 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next

            '----   Il comando successivo fa si che la prima riga non sia evidenziata
            On Error Resume Next
            ' With an empty grid Rows(0) fails and is skipped.
            .Rows(0).Selected = False

            ' When PosDgv1 is set, the grid scrolls back to PosStart1 and reselects row PosDgv1;
            ' an index past the row count just skips that statement.
            If IsNt(PosDgv1) Then
            Else
                .FirstDisplayedScrollingRowIndex = PosStart1
                .Rows(.FirstDisplayedScrollingRowIndex).Selected = False
                .Rows(0).Selected = False
                .Rows(PosDgv1).Selected = True
            End If

        End With

        TraduciFormDataGrid_CespitiCorrezione()

        Exit Sub
errorpath:
        Cs_close(cs, Command)
    End Sub

    Private Sub Azzera()
        N_riga = 0
        DataAmm.Text = ""
        Inizio.Text = ""
        Fine.Text = ""
        ' Amounts reset to the same two-decimal text the grid values get from FormatNumber.
        ImportoAmm.Text = "0,00"
        EuroAmm.Text = "0,00"
        C_ContoFondoAmm = 0
        C_ContoQuotaAmm = 0
        C_ProgettoAmm = 0
        N_transizione = 0
        ' Sede_Passaggio is also the idsede that Salvataggio writes for the asset.
        Sede_Passaggio = 0

        ' Display texts are reloaded for the zero codes, so the combos match the cleared state.
        CaricaDcBItemAmm()
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)
        DcBItemFondo1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondoAmm)
        DcBItemQuota1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuotaAmm)
    End Sub

    Private Sub VisualizzaAmm()
        ' Cells are read by column name, the aliases of Ridimensiona's query, so hiding or
        ' resizing columns does not affect this; residuoanno, for example, is A.Importo.
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        DataAmm.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
        Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataInizio").Value
        Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataFine").Value
        ImportoAmm.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoanno").Value, 2)
        EuroAmm.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoannoeuro").Value, 2)
        C_ContoFondoAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idfondo").Value
        C_ContoQuotaAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcquota").Value
        C_ProgettoAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

        CaricaDcBItemAmm()
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoAmm)
        ' Option15 decides whether the report code or the name comes first; Azzera and Visualizza
        ' always put the name first.
        DcBItemFondo1.Text = CaricaValore("conti", If(Option15.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoFondoAmm)
        DcBItemQuota1.Text = CaricaValore("conti", If(Option15.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoQuotaAmm)
    End Sub
    Private Sub Visualizza()

        Dim bd As DateTime

        With rrcd1
            .Open("select * from cespiti where idcespite = " & Id_Cespite, cn, 2, 3)
            ' From here a failing read, such as a Null field or no matching row, skips that
            ' statement and leaves the control or field as it was.
            On Error Resume Next
            N_pn.Text = .fields("numerotransazione").value
            DataTransazione.Text = .fields("dataTransazione").value

            ' N_pn.Text + 0 forces a number: "15" gives 15 and the site is read, while 0 gives
            ' site 0; text that is not numeric makes the whole statement fail, leaving
            ' Sede_Passaggio unchanged.
            If N_pn.Text + 0 > 0 Then Sede_Passaggio = .fields("idsede").value Else Sede_Passaggio = 0
            C_Stato = .fields("idorigine").Value
            C_SedeAmm = .fields("IdField").Value

            DataInProcedura.Text = .fields("DataInizioProcedura").Value
            DataAcquisto.Text = .fields("DataAcquisto").Value
            DataInstallazione.Text = .fields("DataInstallazione").Value
            NumeroFattura.Text = .fields("NumeroFattura").Value
            C_Progetto = .fields("idprogetto").Value
            C_Conto = .fields("idconto").Value
            C_Contatto = .fields("idContatto").Value
            Marca.Text = .fields("Marca").Value
            Descrizione.Text = .fields("descrizione").Value
            C_Valuta = .fields("IdValuta").Value
            Prezzo.Text = FormatNumber(.fields("PrezzoUnitario").Value, 2)
            Quantita.Text = FormatNumber(.fields("quantità").Value, 2)
            QuotaAmm.Text = FormatNumber(.fields("QuotaAmm").Value, 2)
            QuotaAmmAcc.Text = FormatNumber(.fields("QuotaAmmAcc").Value, 2)
            C_ContoFondo = .fields("idfondo").Value
            C_ContoQuota = .fields("idcquota").Value
            C_Conservazione = .fields("idcondizioni").Value
            Titolo.Text = .fields("Titolo").Value
            ' The third argument False drops the leading zero, so 0.5 is shown without the 0
            ' before the decimal separator.
            Importo.Text = FormatNumber(.fields("importo").Value, 2, False)
            Euro.Text = FormatNumber(.fields("Euro").Value, 2, False)
            .Close()
        End With

        DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        DCConservazione.Text = CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
        DcProgettoL0.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        N_Sede.Text = CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)

        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        ' Project ids above 10000000 replace the stored quota account with the asset account, both
        ' for display here and for the next Salvataggio.
        If C_Progetto > 10000000 Then C_ContoQuota = C_Conto
        DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
        DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)

        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ' Importo is recomputed as price times quantity, for example 12.50 × 4 = 50.00; with
        ' C_Valuta equal to 1001 Euro gets the same value, otherwise Cambio() supplies it.
        If IsNt(Prezzo.Text) = False And IsNt(Quantita.Text) = False Then
            Dim valoreImporto As Decimal = (Prezzo.Text + 0) * (Quantita.Text + 0)
            Importo.Text = FormatNumber(valoreImporto, 2, False)
            If C_Valuta = 1001 Then
                Euro.Text = FormatNumber(valoreImporto, 2, False)
            Else
                Euro.Text = FormatNumber(Cambio(), 2, False)
            End If
        End If

        ' The reference date for F_Procedura is the first filled of procedure start, transaction,
        ' installation and purchase dates; when none is filled bd keeps its default value and
        ' IsNt(bd) decides whether Today is used.
        If IsNt(Euro.Text) = False Then
            If IsNt(DataInProcedura.Text) = False Then
                bd = DateSerial(Year(DataInProcedura.Text), Month(DataInProcedura.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInProcedura.Text))
            ElseIf IsNt(DataTransazione.Text) = False Then
                bd = DateSerial(Year(DataTransazione.Text), Month(DataTransazione.Text), Microsoft.VisualBasic.DateAndTime.Day(DataTransazione.Text))
            ElseIf IsNt(DataInstallazione.Text) = False Then
                bd = DateSerial(Year(DataInstallazione.Text), Month(DataInstallazione.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInstallazione.Text))
            ElseIf IsNt(DataAcquisto.Text) = False Then
                bd = DateSerial(Year(DataAcquisto.Text), Month(DataAcquisto.Text), Microsoft.VisualBasic.DateAndTime.Day(DataAcquisto.Text))
            End If
            If IsNt(bd) = False Then
                C_Procedura = F_Procedura(Euro.Text, "Euro", bd, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
            Else
                C_Procedura = F_Procedura(Euro.Text, "Euro", Today, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
            End If
        End If
        ' When Euro is empty no new procedure is computed, so C_Procedura keeps whatever value it
        ' held before this call.
        If IsNt(C_Procedura) = False Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If

    End Sub

End Class
