' Maintains the rows of BustePagaStd2024, each pairing a debit account (IdContoD, from DcCombo0)
' with a credit account (IdContoA, from DcCombo1) for one country and contract type. On the first
' tab, DataGrid1 lists the rows for the current country and type. Double-clicking a row loads it
' through Visualizza, Command9 writes it back through Salvataggio, and Command3 deletes it. On the
' second tab, the user picks an origin and a destination type, DataGrid2 shows both, and Button1
' copies origin rows to the destination type. The handlers share their selections through the C_
' fields: C_Riga is the row being edited, and any country other than 1 forces type 7 and IdHq 0
' both when saving and when filtering.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.SqlClient
Partial Friend Class StrutturaBustaPaga
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced by cs2.CreateCommand on every grid load, then disposed and passed to Cs_close after
    ''' the reader has been consumed.
    ''' </summary>
    Dim Command01 As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Receives the SQL text of the most recent grid query from both Ridimensiona and
    ''' RidimensionaDouble.
    ''' </summary>
    Dim StringaExportDG As String
    ''' <summary>
    ''' Id of the row being edited. Salvataggio opens the row with this Id and adds a new one when
    ''' none matches. Azzera, the delete and form closing reset it to 0, and a grid double-click
    ''' sets it.
    ''' </summary>
    Dim C_Riga As Double
    ''' <summary>
    ''' Debit account id committed from DcCombo0 and stored as IdContoD. It also feeds
    ''' Conto_Collegato for IdGruppoD.
    ''' </summary>
    Dim C_Oneri As Double
    ''' <summary>
    ''' Credit account id committed from DcCombo1 and stored as IdContoA. Delete in DcCombo1 resets
    ''' it to 0.
    ''' </summary>
    Dim C_Debito As Double
    ''' <summary>
    ''' Country id. A value of 1 selects rows with IdHq = 1 and IdStato = 1. Any greater value
    ''' selects rows with IdHq other than 1, that IdStato, and type 7.
    ''' </summary>
    Dim C_Stato As Double
    ''' <summary>
    ''' Contract type for the first tab. It is ignored in favour of 7 whenever C_Stato is greater
    ''' than 1.
    ''' </summary>
    Dim C_Tipoanagrafica As Double
    ''' <summary>
    ''' Origin and destination types for the duplicate tab. They are cleared to 0 on every
    ''' TabControl1 click.
    ''' </summary>
    Dim C_TipoanagraficaO As Double
    Dim C_TipoanagraficaD As Double
    Dim pos As Integer
    Dim i As Integer
    ''' <summary>
    ''' Current row and top visible row of DataGrid1, saved on double-click so that Ridimensiona can
    ''' scroll back after a save or delete.
    ''' </summary>
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Writes the edit fields into the row with Id C_Riga through a keyset, pessimistic rrcd1
    ''' recordset, then reloads DataGrid1. Open runs before the error handler is set, so a failure
    ''' there propagates unchanged. Later failures are rethrown as ApplicationException, which
    ''' Command9_Click shows in a message box.
    ''' </summary>
    Private Sub Salvataggio()
        With rrcd1
            sql = "select * from BustePagaStd2024 where id =" & C_Riga
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The handler is set only after Open succeeds, so CancelUpdate and Close in the
            ' handler always act on an open recordset.
            On Error GoTo ErroreSalvataggio
            ' No row with that Id means a new row, for example C_Riga = 0 after Azzera. Otherwise
            ' the same fields overwrite the existing row.
            If .EOF Then
                .AddNew()
            End If
            ' This default of 1 is overridden below when the country is not 1.
            .Fields("IdHq").Value = 1
            .Fields("Description").Value = Titolo.Text
            .Fields("IdContoD").Value = C_Oneri
            .Fields("IdContoA").Value = C_Debito
            .Fields("IdTipoAnagrafica").Value = C_Tipoanagrafica
            ' IdGruppoD is not chosen on the form. It is whatever Conto_Collegato returns for the
            ' debit account, so changing the debit account also changes the stored group.
            .Fields("IdGruppoD").Value = Conto_Collegato(C_Oneri)
            ' The flag is reset before the check, so unchecking the box clears a flag that an
            ' edited row had set.
            .Fields("QuotaOng").Value = 0
            If CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked Then
                .Fields("QuotaOng").Value = 1
            End If
            ' The stored values mirror the WHERE clause of Ridimensiona, so the saved row appears
            ' in the reloaded grid. Example: C_Stato = 3 with type 2 is stored as IdHq 0, IdStato
            ' 3, type 7, and the grid filter for country 3 (IdHq not 1, IdStato 3, type 7) shows
            ' it.
            If C_Stato = 1 Then
                .Fields("IdHq").Value = 1
                .Fields("IdStato").Value = 1
            Else
                .Fields("IdHq").Value = 0
                .Fields("IdStato").Value = C_Stato
                .Fields("IdTipoAnagrafica").Value = 7
            End If
            ' Update commits the row. Close frees rrcd1, which Visualizza opens again on the next
            ' double-click.
            .Update()
            .Close()
            ' From here errors are ignored. A failure inside Ridimensiona is swallowed and does
            ' not reach Command9_Click as a save error.
            On Error Resume Next
        End With
        Ridimensiona()
        Exit Sub
ErroreSalvataggio:
        Dim MsgErrore As String = Err.Description
        ' Errors from CancelUpdate or Close, for example when there is no pending edit, are
        ' ignored so that they cannot replace the original message.
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        ' The local handler must be cleared first; otherwise the Throw would be caught by the
        ' active On Error statement instead of leaving the method.
        On Error GoTo 0
        Throw New ApplicationException(MsgErrore)
    End Sub

    ''' <summary>
    ''' Commits the chosen debit account and moves on to the credit combo. Nothing changes when no
    ''' item is selected. With Option Strict Off, the Object value converts implicitly to Double.
    ''' </summary>
    Private Sub DcCombo0_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcCombo0.SelectionChangeCommitted
        If DcCombo0.SelectedValue Is Nothing Then Exit Sub
        C_Oneri = DcCombo0.SelectedValue
        ' Replaces any typed text with the selected item's display text, so the box matches the id
        ' held in C_Oneri.
        DcCombo0.Text = DcCombo0.GetItemText(DcCombo0.SelectedItem)
        DcCombo1.Focus()
    End Sub

    ''' <summary>
    ''' Same as the debit combo, but stores C_Debito and moves focus to the save button.
    ''' </summary>
    Private Sub DcCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcCombo1.SelectionChangeCommitted
        If DcCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Debito = DcCombo1.SelectedValue
        DcCombo1.Text = DcCombo1.GetItemText(DcCombo1.SelectedItem)
        Command9.Focus()
    End Sub

    ''' <summary>
    ''' Selecting the whole text lets typing replace it, for example to enter a search string for
    ''' F8.
    ''' </summary>
    Private Sub DcCombo0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo0.Enter
        With DcCombo0
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DcCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCombo1.Enter
        With DcCombo1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) moves to the credit combo. Unlike the other key handlers here, the key
    ''' is not marked as handled.
    ''' </summary>
    Private Sub DcCombo0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo0.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            DcCombo1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab moves to the save button.
    ''' </summary>
    Private Sub DcCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcCombo1.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            Command9.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which resets C_Riga and calls Back_Form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        ' A save happens only with a title, a usable account pair, F_Economico(C_Oneri) returning
        ' True, and both contract type and country set. The first three checks leave without any
        ' message. The account check blocks only when IsNt holds for both accounts.
        If IsNt(Titolo.Text) = True Then

        ElseIf IsNt(C_Oneri) = True And IsNt(C_Debito) = True Then


        ElseIf F_Economico(C_Oneri) = False Then

        ElseIf IsNt(C_Tipoanagrafica) = True Then
            ' A missing type or country sends focus to the combo that needs filling, without a
            ' message.
            DcTipoAnagr.Focus()
        ElseIf IsNt(C_Stato) = True Then
            DcStati.Focus()
        Else

            ' Salvataggio also forces type 7 for such countries. Setting it here keeps
            ' C_Tipoanagrafica consistent with the stored row.
            If C_Stato > 1 Then
                C_Tipoanagrafica = 7
            End If
            ' Azzera runs only after a successful save, so a failed save leaves the user's input
            ' in place for correction.
            Try
                Salvataggio()
                Azzera()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Clears the edit fields for a new entry and sets C_Riga to 0, so the next save adds a row.
    ''' Country, type and the grid filter are left untouched.
    ''' </summary>
    Private Sub Azzera()
        C_Riga = 0
        Titolo.Text = ""
        C_Oneri = 0
        C_Debito = 0
        ' The account texts are set by the same CaricaValore lookup used for real ids, here with
        ' id 0.
        DcCombo0.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Oneri)
        DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Debito)
        CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub

    Private Sub StrutturaBustePaga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With Me
            ' Errors are ignored for the whole load, so a failing query leaves its combo unfilled
            ' and the load continues.
            On Error Resume Next
            ' This is only a starting value; it is replaced below once the country list has been
            ' built.
            C_Stato = Id_StatoGlobale


            ' The same type list fills the first-tab combo and the origin and destination combos
            ' of the duplicate tab.
            CaricaCB(.DcTipoAnagr, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")
            CaricaCB(.DcTipoO, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")
            CaricaCB(.DcTipoD, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")

            ' Credit accounts: idmastro 2, excluding any idconto that appears in TipoAnagrafica or
            ' TabellacontiUtiliTransfersHQ. DcCombo1_KeyUp repeats these conditions for F8 and F9.
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto from conti"
            sql = sql & vbCrLf & " where idmastro = 2    "
            sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica where  idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellacontiUtiliTransfersHQ where  idconto = conti.idconto)"
            sql = sql & vbCrLf & " order by contoreport + ' ' + Nomeconto"
            CaricaCB(.DcCombo1, sql, "Nomeconto", "idconto")

            ' Debit accounts: idmastro 4 with idprogetto 10000001. DcCombo0_KeyUp repeats this
            ' filter for F8 and F9.
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto from conti"
            sql = sql & vbCrLf & " where idmastro = 4    "
            sql = sql & vbCrLf & " and idprogetto = 10000001 "
            sql = sql & vbCrLf & " order by contoreport + ' ' + Nomeconto"

            CaricaCB(.DcCombo0, sql, "Nomeconto", "idconto")

            ' Only countries that have at least one ElencoSedi row are listed. GROUP BY collapses
            ' several rows of the same country into one item.
            sql = "SELECT "
            sql = sql & vbCrLf & "Stati.IdStato"
            sql = sql & vbCrLf & ", DescStato "
            sql = sql & vbCrLf & "FROM stati"
            sql = sql & vbCrLf & "INNER JOIN ElencoSedi On Elencosedi.idStato= Stati.IdStato"
            ' When a country is set globally, the list is limited to that single country.
            If Id_StatoGlobale > 1 Then
                sql = sql & vbCrLf & "WHERE Stati.IdStato =  " & Id_StatoGlobale
            End If
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & "Stati.IdStato"
            sql = sql & vbCrLf & ", DescStato "
            sql = sql & vbCrLf & " order by descstato"
            CaricaCB(.DcStati, sql, "descstato", "idStato")
            ' The form starts on Id_StatoGlobale when the country list was limited to it,
            ' otherwise on country 1.
            If Id_StatoGlobale > 1 Then
                C_Stato = Id_StatoGlobale
                C_Tipoanagrafica = 7
            Else
                C_Stato = 1
            End If
            .DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            ' Azzera runs after the country is set, so the grid filter is ready while the edit
            ' fields start empty.
            Azzera()
        End With
        ' The labels are translated before the first grid load. Both steps run outside the With
        ' block, so its Resume Next does not hide their errors.
        TraduciFromStrutturaBustaPaga()
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Reloads DataGrid1 with the rows for the current country and type. When either is missing, it
    ''' only moves focus to that combo and leaves the grid as it was.
    ''' </summary>
    Private Sub Ridimensiona()
        If IsNt(C_Stato) = True Then
            DcStati.Focus()
        ElseIf IsNt(C_Tipoanagrafica) = True Then
            DcTipoAnagr.Focus()
        Else
            sql = " SELECT  "
            sql = sql & vbCrLf & "  BustePagaStd2024.Id "
            sql = sql & vbCrLf & ",  BustePagaStd2024.IdHq "
            sql = sql & vbCrLf & ", BustePagaStd2024.Description"
            sql = sql & vbCrLf & ", C1.contoreport + ' ' + C1.nomeconto As Oneri "
            sql = sql & vbCrLf & ", C2.contoreport + ' ' + C2.nomeconto As Debito "
            sql = sql & vbCrLf & ", BustePagaStd2024.QuotaOng "
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoD"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoA "
            sql = sql & vbCrLf & ", BustePagaStd2024.IdGruppoD"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " BustePagaStd2024 "
            ' Left joins keep a row visible even when an account id has no match in conti; the
            ' account name column is then null.
            sql = sql & vbCrLf & " left JOIN conti C1 ON C1.IdConto= BustePagaStd2024.IdContoD "
            sql = sql & vbCrLf & " left JOIN conti C2 ON C2.IdConto = BustePagaStd2024.IdContoA"
            ' These two filters match what Salvataggio writes for each case, so every saved row
            ' falls under exactly one of them.
            If C_Stato > 1 Then
                sql = sql & vbCrLf & " WHERE NOT BustePagaStd2024.IdHq = 1 "
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdStato =   " & C_Stato
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdTipoAnagrafica =  7"
            Else
                sql = sql & vbCrLf & " WHERE BustePagaStd2024.IdHq = 1 "
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdStato = 1 "
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdTipoAnagrafica =   " & C_Tipoanagrafica
            End If


            ' Within each IdHq value, rows with QuotaOng set come first, then rows follow in debit
            ' and credit account order.
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " BustePagaStd2024.IdHq "
            sql = sql & vbCrLf & ", BustePagaStd2024.QuotaOng DESC"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoD"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoA "
            ' cs2 is used after Apri_Cs2 and handed back to Cs_close once the reader has been read
            ' into the table.
            Apri_Cs2()
            Dim dataTable As New DataTable
            Command01 = cs2.CreateCommand
            Command01.CommandText = sql
            StringaExportDG = Command01.CommandText
            dataTable.Clear()
            ' DataTable.Load reads the whole result, so the grid no longer depends on the reader
            ' or connection afterwards.
            dataTable.Load(Command01.ExecuteReader)
            Command01.Dispose()
            DataGrid1.InitializeLifetimeService()
            ' The BindingSource over the table is what the auto-filter header cells work against.
            Dim sortingBinding As New System.Windows.Forms.BindingSource(dataTable, Nothing)
            DataGrid1.ReadOnly = False
            DataGrid1.DataSource = sortingBinding
            'Applichiamo il filtro all'header
            If Not DataGrid1.DataSource Is Nothing Then
                For Each dgClmn As DataGridViewColumn In DataGrid1.Columns
                    ' Every column header is wrapped in an auto-filter header cell and given a
                    ' fixed 10.2-pixel font on each reload.
                    dgClmn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgClmn.HeaderCell)
                    dgClmn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
                Next
            End If
            DataGrid1.RowTemplate.Height = 19
            Cs_close(cs2, Command01)
            DataGrid1.Refresh()

            ' The indexes follow the SELECT order: 0 Id, 1 IdHq, 2 Description, 3 Oneri, 4 Debito,
            ' 5 QuotaOng, 6–8 the raw ids. Changing the column list requires changing these
            ' indexes too.
            DataGrid1.Columns(0).Visible = False
            DataGrid1.Columns(1).Visible = False
            DataGrid1.Columns(2).Width = 195
            DataGrid1.Columns(3).Width = 300 '- contoreport + ' ' + nomeconto As Oneri
            DataGrid1.Columns(4).Width = 300
            DataGrid1.Columns(5).Width = 50
            DataGrid1.Columns(6).Visible = False
            DataGrid1.Columns(7).Visible = False
            DataGrid1.Columns(8).Visible = False

            ' The saved indexes can exceed the new row count, for example after a delete. Setting
            ' an out-of-range scroll index throws, and that error is skipped here.
            On Error Resume Next
            If IsDBNull(PosStart1) = False Then
                ' Scrolls back to the top row saved on double-click, then clears the selection of
                ' that row and of the row that was edited.
                DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1 '- this now becomes the top row again
                DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
                DataGrid1.Rows(PosDgv1).Selected = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads the row with Id C_Riga into the edit fields and combos through rrcd1, then puts focus
    ''' on the title.
    ''' </summary>
    Private Sub Visualizza()
        sql = " CREATE TABLE BustePagaStd2024 ("
        sql = sql & vbCrLf & " Id int  IDENTITY(1, 1) NOT NULL"
        sql = sql & vbCrLf & " ,  IdHq Int Null"
        sql = sql & vbCrLf & " ,  IdContoD Int Null"
        sql = sql & vbCrLf & " ,  IdGruppoD Int Null"
        sql = sql & vbCrLf & " ,  IdContoA Int Null"
        sql = sql & vbCrLf & " ,  Description Nvarchar(60) Null"
        sql = sql & vbCrLf & " ,  QuotaOng Bit Not Null Default 0"
        sql = sql & vbCrLf & " )"



        ' Reads the single row whose Id is C_Riga.
        sql = " SELECT  "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " BustePagaStd2024 "
        sql = sql & vbCrLf & " where BustePagaStd2024.Id  =" & C_Riga

        With rrcd1
            ' The columns allow nulls. A null field makes its assignment fail, and the statement
            ' is skipped, so the earlier value of that variable stays in place.
            On Error Resume Next
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                Titolo.Text = .Fields("Description").Value
                C_Oneri = .Fields("IdContoD").Value
                C_Debito = .Fields("IdContoA").Value
                ' Country and type come from the row, so a later Ridimensiona filters on the
                ' loaded row's country, not on the previous choice.
                C_Stato = .Fields("IdStato").Value
                C_Tipoanagrafica = .Fields("IdTipoAnagrafica").Value
                If C_Stato > 1 Then
                    C_Tipoanagrafica = 7
                End If
                ' The combo texts are rebuilt from the loaded ids, so each combo shows the name
                ' for the id held in its variable.
                DcTipoAnagr.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipoanagrafica)
                DcCombo0.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Oneri)
                DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Debito)
                CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
                ' Any nonzero QuotaOng checks the box; zero leaves it unchecked as set just above.
                If Not .Fields("QuotaOng").Value = 0 Then
                    CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
                End If

            End If
            ' Closing releases rrcd1 for Salvataggio, which opens it again by the same Id.
            .Close()
        End With

        Titolo.Focus()
    End Sub

    ''' <summary>
    ''' Copies Cancel and CloseReason into locals and does nothing else, so closing is never
    ''' cancelled here.
    ''' </summary>
    Private Sub StrutturaBustePaga_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

    End Sub

    ''' <summary>
    ''' C_Riga is cleared before Back_Form. Errors from either step are ignored.
    ''' </summary>
    Private Sub StrutturaBustePaga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        C_Riga = 0
        Back_Form()

    End Sub

    ''' <summary>
    ''' Loads the double-clicked row for editing and records the scroll position for the next grid
    ''' reload.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = False Then
            On Error Resume Next
            ' These positions are read by Ridimensiona after the following save or delete.
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex '- to save the current top row
            PosDgv1 = DataGrid1.CurrentRow.Index
        End If

        ' The Id is read by column name, so it does not depend on the hidden columns' order. If
        ' there is no current row, the error is skipped and the previous C_Riga is loaded again.
        C_Riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("Id").Value

        Visualizza()
        Titolo.Focus()
    End Sub

    ''' <summary>
    ''' Rewrites the text from C_Stato on entry, discarding any text typed earlier that was never
    ''' committed.
    ''' </summary>
    Private Sub DcStati_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcStati.Enter
        With DcStati
            On Error Resume Next
            .Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab is marked as handled and moves to the type combo, but only once a country is
    ''' set.
    ''' </summary>
    Private Sub DcStati_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcStati.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNt(C_Stato) = False Then
                DcTipoAnagr.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Commits the country and reloads DataGrid1. For country 1 focus goes to the type combo. For
    ''' any other country the type is forced to 7, shown, and focus skips straight to the title.
    ''' </summary>
    Private Sub DcStati_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcStati.SelectionChangeCommitted
        If DcStati.SelectedValue Is Nothing Then Exit Sub
        C_Stato = DcStati.SelectedValue
        DcStati.Text = DcStati.GetItemText(DcStati.SelectedItem)
        If C_Stato = 1 Then
        Else
            C_Tipoanagrafica = 7
        End If
        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        If C_Stato = 1 Then
            Ridimensiona()
        Else
            C_Tipoanagrafica = 7
            DcTipoAnagr.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipoanagrafica)
            Ridimensiona()
            Titolo.Focus()
            Exit Sub
        End If
        ' Reached only for country 1, because every other country exits above.
        If Not IsNt(C_Stato) Then
            DcTipoAnagr.Focus()
        End If
    End Sub

    Private Sub Titolo_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Titolo.Enter
        With Titolo
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' F8 without Shift narrows the debit list to accounts whose name or report code contains the
    ''' typed text, after passing it through Controlla_Likestringa. F9 restores the full list. In
    ''' both cases the text is then reset to the name of the committed C_Oneri. Example: typing
    ''' "abc" then pressing F8 lists only the matching accounts and shows the current account's name
    ''' again.
    ''' </summary>
    Private Sub DcCombo0_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DcCombo0.KeyUp
        ' With Option Strict Off, e.Shift = 0 holds when Shift is not pressed.
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto "
            sql += vbCrLf & " from conti"
            sql += vbCrLf & " where idmastro = 4    "
            sql += vbCrLf & " and idprogetto = 10000001 "
            sql += vbCrLf & " AND (NomeConto like '%" & Controlla_Likestringa(DcCombo0.Text) & "%' "
            sql += vbCrLf & " or  ContoReport like '%" & Controlla_Likestringa(DcCombo0.Text) & "%' )"
            sql += vbCrLf & " order by contoreport + ' ' + Nomeconto"

            CaricaCB(DcCombo0, sql, "NomeConto", "idConto")

            DcCombo0.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Oneri)
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto "
            sql += vbCrLf & " from conti"
            sql += vbCrLf & " where idmastro = 4    "
            sql += vbCrLf & " and idprogetto = 10000001 "
            sql += vbCrLf & " order by contoreport + ' ' + Nomeconto"

            CaricaCB(DcCombo0, sql, "Nomeconto", "idconto")

            DcCombo0.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Oneri)
        End If
    End Sub

    ''' <summary>
    ''' Same as the debit combo, using the credit account filter. Delete also clears the credit
    ''' account, which the debit combo has no key for.
    ''' </summary>
    Private Sub DcCombo1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DcCombo1.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Debito = 0
            DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Debito)
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto "
            sql += vbCrLf & " from conti"
            sql += vbCrLf & " where idmastro = 2    "
            sql += vbCrLf & " and not exists (select idconto from TipoAnagrafica where  idconto = conti.idconto)"
            sql += vbCrLf & " and not exists (select idconto from TabellacontiUtiliTransfersHQ where  idconto = conti.idconto)"
            sql += vbCrLf & " AND (NomeConto like '%" & Controlla_Likestringa(DcCombo1.Text) & "%' "
            sql += vbCrLf & " or  ContoReport like '%" & Controlla_Likestringa(DcCombo1.Text) & "%' )"
            sql += vbCrLf & " order by contoreport + ' ' + Nomeconto"

            CaricaCB(DcCombo1, sql, "NomeConto", "idConto")

            DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Debito)
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
            sql = "SELECT idconto, contoreport + ' ' + Nomeconto as nomeconto "
            sql += vbCrLf & " from conti"
            sql += vbCrLf & " where idmastro = 2    "
            sql += vbCrLf & " and not exists (select idconto from TipoAnagrafica where  idconto = conti.idconto)"
            sql += vbCrLf & " and not exists (select idconto from TabellacontiUtiliTransfersHQ where  idconto = conti.idconto)"
            sql += vbCrLf & " order by contoreport + ' ' + Nomeconto"

            CaricaCB(DcCombo1, sql, "Nomeconto", "idconto")

            DcCombo1.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Debito)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the loaded row after a confirmation. It does nothing when IsNt holds for C_Riga,
    ''' which it does after Azzera.
    ''' </summary>
    Private Sub Command3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Command3.Click
        If IsNt(C_Riga) = True Then
            Exit Sub
        Else
            If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + vbYesNo) = vbNo Then
                Exit Sub
            End If
        End If
        sql = "DELETE FROM BustePagaStd2024  where Id  =" & C_Riga

        cn.Execute(sql)
        ' C_Riga is cleared before the reload and Azzera, so the next save adds a row instead of
        ' writing to the deleted Id.
        C_Riga = 0
        Ridimensiona()
        Azzera()
    End Sub

    ''' <summary>
    ''' After the flag is toggled, focus goes to the save button.
    ''' </summary>
    Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.Click
        Command9.Focus()
    End Sub

    ''' <summary>
    ''' Enter or Tab in the title is marked as handled and moves to the debit combo.
    ''' </summary>
    Private Sub Titolo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Titolo.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            e.Handled = True
            DcCombo0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Commits the origin type and reloads DataGrid2 with a wait cursor, then moves to the
    ''' destination combo.
    ''' </summary>
    Private Sub DcTipoO_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcTipoO.SelectionChangeCommitted
        If DcTipoO.SelectedValue Is Nothing Then Exit Sub
        C_TipoanagraficaO = DcTipoO.SelectedValue
        DcTipoO.Text = DcTipoO.GetItemText(DcTipoO.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        RidimensionaDouble()
        DcTipoD.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Countries other than 1 use only type 7, so the origin is forced to 7, the grid is reloaded
    ''' and focus moves on to the destination.
    ''' </summary>
    Private Sub DcTipoO_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcTipoO.Enter
        If C_Stato > 1 Then
            C_TipoanagraficaO = 7
            DcTipoO.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_TipoanagraficaO)
            DcTipoD.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_TipoanagraficaD)
            RidimensionaDouble()
            DcTipoD.Focus()
        Else
            DcTipoO.Select(0, Len(DcTipoO.Text))
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab reloads DataGrid2 and moves to the destination combo, but only once an origin
    ''' is set.
    ''' </summary>
    Private Sub DcTipoO_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcTipoO.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNt(C_TipoanagraficaO) = False Then
                RidimensionaDouble()
                DcTipoD.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any click on the tab strip clears both duplicate-tab types and their combo texts, so each
    ''' visit starts with no selection.
    ''' </summary>
    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        On Error Resume Next
        C_TipoanagraficaO = 0
        C_TipoanagraficaD = 0
        DcTipoO.Text = CaricaValore("tipoanagrafica", " ", "IdTipoAnagrafica", C_TipoanagraficaO)
        DcTipoD.Text = CaricaValore("tipoanagrafica", " ", "IdTipoAnagrafica", C_TipoanagraficaD)
    End Sub

    ''' <summary>
    ''' Copies the origin type's rows of the current country to the destination type. A missing
    ''' origin or destination leaves without a message. A missing country shows S_MancaCampoObbl,
    ''' and the copy runs only after the user confirms S_Salvo.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If IsNt(C_TipoanagraficaO) = True Then
            Exit Sub
        End If
        If IsNt(C_TipoanagraficaD) = True Then
            Exit Sub
        End If
        If IsNt(C_Stato) Then
            MsgBox(S_MancaCampoObbl)
            DcStati.Focus()
        Else
            If MsgBox(S_Salvo, MsgBoxStyle.Question + vbYesNo) = vbNo Then
                Exit Sub
            End If
            sql = " INSERT INTO BustePagaStd2024 ("
            sql = sql & vbCrLf & "  IdHq "
            sql = sql & vbCrLf & " , IdStato"
            sql = sql & vbCrLf & " , IdTipoAnagrafica "
            sql = sql & vbCrLf & " , IdContoD "
            sql = sql & vbCrLf & " , IdGruppoD "
            sql = sql & vbCrLf & " , IdContoA "
            sql = sql & vbCrLf & " , Description "
            sql = sql & vbCrLf & " , QuotaOng "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & "  IdHq "
            sql = sql & vbCrLf & " , IdStato"
            ' The destination type is written as a constant, while IdHq, IdStato, the accounts,
            ' the description and the flag are copied from each source row.
            sql = sql & vbCrLf & " ,  " & C_TipoanagraficaD
            sql = sql & vbCrLf & " , IdContoD "
            sql = sql & vbCrLf & " , IdGruppoD "
            sql = sql & vbCrLf & " , IdContoA "
            sql = sql & vbCrLf & " , Description "
            sql = sql & vbCrLf & " , QuotaOng "
            sql = sql & vbCrLf & " FROM BustePagaStd2024"
            sql = sql & vbCrLf & " WHERE IdTipoAnagrafica = " & C_TipoanagraficaO
            sql = sql & vbCrLf & " AND IdStato = " & C_Stato
            ' A source row is skipped when the destination type already has a row with the same
            ' IdContoD, or one with the same IdContoA. These subqueries do not filter on IdStato.
            ' Example: origin 2, destination 3, source row (D 100, A 200); any type-3 row with A
            ' 200 in any country blocks the copy.
            sql = sql & vbCrLf & " AND NOT EXISTS (SELECT IdContoD FROM BustePagaStd2024 D1"
            sql = sql & vbCrLf & "                      WHERE IdTipoAnagrafica =" & C_TipoanagraficaD
            sql = sql & vbCrLf & "                      AND IdContoD = BustePagaStd2024.IdContoD)"
            sql = sql & vbCrLf & " AND NOT EXISTS (SELECT IdContoA FROM BustePagaStd2024 D2"
            sql = sql & vbCrLf & "                      WHERE IdTipoAnagrafica =" & C_TipoanagraficaD
            sql = sql & vbCrLf & "                      AND IdContoA = BustePagaStd2024.IdContoA)"

            cn.Execute(sql)
            ' The reload shows the origin and destination rows together, so the copied rows appear
            ' beside their sources.
            RidimensionaDouble()
        End If

    End Sub

    ''' <summary>
    ''' Commits the destination type and reloads DataGrid2 so that both types are shown.
    ''' </summary>
    Private Sub DcTipoD_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcTipoD.SelectionChangeCommitted
        If DcTipoD.SelectedValue Is Nothing Then Exit Sub
        C_TipoanagraficaD = DcTipoD.SelectedValue
        DcTipoD.Text = DcTipoD.GetItemText(DcTipoD.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        RidimensionaDouble()
        Titolo.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub DcTipoD_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcTipoD.Enter
        DcTipoD.Select(0, Len(DcTipoD.Text))
    End Sub

    ''' <summary>
    ''' Enter or Tab reloads DataGrid2 and moves to the copy button once a destination is set.
    ''' </summary>
    Private Sub DcTipoD_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcTipoD.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            eventArgs.Handled = True
            If IsNt(C_TipoanagraficaD) = False Then
                RidimensionaDouble()
                Button1.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Commits the first-tab contract type and reloads DataGrid1 for it with a wait cursor.
    ''' </summary>
    Private Sub DcTipoAnagr_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcTipoAnagr.SelectionChangeCommitted
        If DcTipoAnagr.SelectedValue Is Nothing Then Exit Sub
        C_Tipoanagrafica = DcTipoAnagr.SelectedValue
        DcTipoAnagr.Text = DcTipoAnagr.GetItemText(DcTipoAnagr.SelectedItem)

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Ridimensiona()
        Titolo.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' For countries other than 1 the type cannot be chosen: it is set to 7 and focus jumps to the
    ''' title.
    ''' </summary>
    Private Sub DcTipoAnagr_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcTipoAnagr.Enter
        If C_Stato > 1 Then
            C_Tipoanagrafica = 7
            DcTipoAnagr.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipoanagrafica)
            Titolo.Focus()
        Else
            DcTipoAnagr.Select(0, Len(DcTipoAnagr.Text))
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab reloads DataGrid1 and moves to the title once a type is set.
    ''' </summary>
    Private Sub DcTipoAnagr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DcTipoAnagr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(C_Tipoanagrafica) = False Then
                Ridimensiona()
                Titolo.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads DataGrid2 for the duplicate tab. It uses the same country filter as Ridimensiona,
    ''' but the type must equal the origin or, once set, the destination. It needs a country and an
    ''' origin; otherwise it only moves focus.
    ''' </summary>
    Private Sub RidimensionaDouble()
        Dim Dt As DataTable
        Dim Bs As BindingSource
        Dim C As DataGridViewColumn
        If IsNt(C_Stato) = True Then
            DcStati.Focus()
        ElseIf IsNt(C_TipoanagraficaO) Then
            DcTipoO.Focus()
        Else
            sql = " Select  "
            sql = sql & vbCrLf & "  BustePagaStd2024.Id "
            sql = sql & vbCrLf & ", BustePagaStd2024.IdHq "
            sql = sql & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            sql = sql & vbCrLf & ", BustePagaStd2024.Description"
            sql = sql & vbCrLf & ", C1.contoreport + ' ' + C1.nomeconto As Oneri "
            sql = sql & vbCrLf & ", C2.contoreport + ' ' + C2.nomeconto As Debito "
            sql = sql & vbCrLf & ", BustePagaStd2024.QuotaOng "
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoD"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoA "
            sql = sql & vbCrLf & ", BustePagaStd2024.IdGruppoD"
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " BustePagaStd2024 "
            ' The inner join drops any row whose type is missing from tipoanagrafica, unlike the
            ' left joins on the accounts.
            sql = sql & vbCrLf & "INNER JOIN tipoanagrafica ON  BustePagaStd2024.IdTipoAnagrafica =  tipoanagrafica.IdTipoAnagrafica"
            sql = sql & vbCrLf & " left JOIN conti C1 ON C1.IdConto= BustePagaStd2024.IdContoD "
            sql = sql & vbCrLf & " left JOIN conti C2 ON C2.IdConto = BustePagaStd2024.IdContoA"
            If C_Stato > 1 Then
                sql = sql & vbCrLf & " WHERE NOT BustePagaStd2024.IdHq = 1 "
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdStato =   " & C_Stato
            Else
                sql = sql & vbCrLf & " WHERE BustePagaStd2024.IdHq = 1 "
                sql = sql & vbCrLf & " AND BustePagaStd2024.IdStato = 1 "
            End If
            ' Example: O = 2, D = 5 with country 1 gives IdHq = 1 AND IdStato = 1 AND (type = 2 OR
            ' type = 5). With no destination, only the origin term remains inside the parentheses.
            sql = sql & vbCrLf & " AND (BustePagaStd2024.IdTipoAnagrafica =   " & C_TipoanagraficaO
            If IsNt(C_TipoanagraficaD) = False Then sql = sql & vbCrLf & " OR BustePagaStd2024.IdTipoAnagrafica =   " & C_TipoanagraficaD
            sql = sql & vbCrLf & " )"


            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " BustePagaStd2024.IdHq "
            ' Ordering by type name keeps the origin and destination rows in separate blocks.
            sql = sql & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            sql = sql & vbCrLf & ", BustePagaStd2024.Description"
            sql = sql & vbCrLf & ", BustePagaStd2024.QuotaOng DESC"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoD"
            sql = sql & vbCrLf & ", BustePagaStd2024.IdContoA "

            Apri_Cs2()
            Dt = New DataTable
            Command01 = cs2.CreateCommand
            Command01.CommandText = sql
            StringaExportDG = Command01.CommandText
            Dt.Clear()
            Dt.Load(Command01.ExecuteReader)
            Command01.Dispose()
            DataGrid2.InitializeLifetimeService()
            Bs = New System.Windows.Forms.BindingSource(Dt, Nothing)
            DataGrid2.ReadOnly = False
            DataGrid2.DataSource = Bs
            'Applichiamo il filtro all'header
            If Not DataGrid2.DataSource Is Nothing Then
                For Each C In DataGrid2.Columns
                    C.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(C.HeaderCell)
                    C.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
                Next
            End If
            DataGrid2.RowTemplate.Height = 19
            Cs_close(cs2, Command01)
            DataGrid2.Refresh()
            ' Column order here is 0 Id, 1 IdHq, 2 TipoAnagrafe, 3 Description, 4 Oneri, 5 Debito,
            ' 6 QuotaOng, and from 7 on the raw ids, which the loop hides.
            DataGrid2.Columns(0).Visible = False
            DataGrid2.Columns(1).Visible = False
            DataGrid2.Columns(2).Width = 130 '- TipoAnagrafe
            DataGrid2.Columns(3).Width = 200 '- descriptio
            DataGrid2.Columns(4).Width = 300 '- contoreport + ' ' + nomeconto As Oneri
            DataGrid2.Columns(5).Width = 300
            DataGrid2.Columns(6).Width = 50
            For i = 7 To DataGrid2.Columns.Count - 1
                DataGrid2.Columns(i).Visible = False
            Next

        End If

    End Sub
    ''' <summary>
    ''' Sets the label, checkbox and tab captions for Id_LinguaClient. Any code other than EN, ES,
    ''' PO or FR gets the Italian texts from Case Else.
    ''' </summary>
    Private Sub TraduciFromStrutturaBustaPaga()
        ' A failing assignment is skipped, so the remaining captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label11.Text = "Credit - Financial Report"
                Label10.Text = "Debit C/Economic"
                Label2.Text = "Contract Kind"
                CheckBox1.Text = "Social charges or funds"
                Label4.Text = "Output"
                Label3.Text = "Origin"
                Label21.Text = "Payslip Structure"
                Label6.Text = "Country"
                Label1.Text = "Kind"
                TabPage1.Text = "Standard"
                TabPage2.Text = "DUPLICATE"

            Case "ES"
                Label11.Text = "Crédito - Balance General"
                Label10.Text = "Deuda C/Económica"
                Label2.Text = "Tipo contrato"
                CheckBox1.Text = "Cargas o fondos sociales"
                Label4.Text = "Destino"
                Label3.Text = "Origen"
                Label21.Text = "Estructura de Salario"
                Label6.Text = "Pays"
                Label1.Text = "Tipo"
                TabPage1.Text = "Estándar"
                TabPage2.Text = "Doblar"
            Case "PO"
                Label11.Text = "Crédito - Balanço Patrimonial"
                Label10.Text = "Dívida C/Econômica"
                Label2.Text = "Tipo contrato"
                CheckBox1.Text = "Encargos ou fundos sociais"
                Label4.Text = "Destino"
                Label3.Text = "Origem"
                Label21.Text = "Estrutura do Salário"
                Label6.Text = "Paìs"
                Label1.Text = "Tipo"
                TabPage1.Text = "Padrão"
                TabPage2.Text = "DUPLICATE"

            Case "FR"
                Label11.Text = "Crédit - Bilan"
                Label10.Text = "Dette C/Économique"
                Label2.Text = "Type de contrat"
                CheckBox1.Text = "Charges ou caisses sociales"
                Label4.Text = "Destination"
                Label3.Text = "Origine"
                Label21.Text = "Structure des Salaire"
                Label6.Text = "Pays"
                Label1.Text = "Types"
                TabPage1.Text = "Standard"
                TabPage2.Text = "DOUBLE"

            Case Else
                Label11.Text = "Avere - C/Patrimoniali"
                Label10.Text = "Dare C/Economico"
                Label2.Text = "Tipo contratto"
                CheckBox1.Text = "Oneri Sociali o Fondi"
                Label4.Text = "Destinazione"
                Label3.Text = "Origine"
                Label21.Text = "Struttura Busta Paga"
                Label6.Text = "Stato"
                Label1.Text = "Tipo"
                TabPage1.Text = "Standard"
                TabPage2.Text = "DUPLICA"
        End Select

    End Sub
End Class
