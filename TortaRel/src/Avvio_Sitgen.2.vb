' Maintains the account columns of four lookup tables, chosen by OrigineDatiConti: 0
' tipoanagrafica, 1 bustetabellacontiutili, 2 tabellacontiutiliTransfersHQ, 3
' tabellacontiutilicontributi. Command14 writes the chosen account C_tipoanagrafica and its linked
' account into the row id_tabella of the current table through the shared ADODB recordset
' ModuliUniversali.rrcd1. It then reloads DataGrid4 through an ADO.NET command on cs. Command18
' advances OrigineDatiConti through the cycle 0,1,2,3,0 and reloads the grid for the new table,
' recording scroll and row positions in PosStart4 and PosDgv4. Command2 and Command3 open other
' forms by name and hide this one.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ControlChars
Imports System.Data.OleDb
Imports System.Math
Imports System.DateTime
Imports ADODB

Partial Public Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the selected account into the current row of the active table, then reloads DataGrid4
    ''' for that table. Both steps key on OrigineDatiConti: for 0 the row is matched on
    ''' idtipoanagrafica, for 1 to 3 on id. Only one write block runs, since the selector holds a
    ''' single value; a value outside 0 to 3 writes nothing and also matches no reload case.
    ''' </summary>
    Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click

        ' With no selected row there is nothing to update; this check runs before the button is
        ' disabled, so the button stays usable after an early exit.
        If IsNothing.IsNt(id_tabella) = True Then Exit Sub

        ' Disabled before the write so a second click cannot start another pessimistic update; it
        ' is disabled again at the end and nothing in this method enables it.
        Command14.Enabled = False
        Controllo.Text = OrigineDatiConti
        If OrigineDatiConti = 0 Then
            ' A keyset cursor with a pessimistic lock lets this single row be edited in place and
            ' written back with Update. A row with this id must exist, because MoveFirst on an
            ' empty recordset raises an error and no On Error handler is active yet at this point.
            ModuliUniversali.rrcd1.Open("Select * from tipoanagrafica where idtipoanagrafica = " & id_tabella, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ModuliUniversali.rrcd1.MoveFirst()
            ModuliUniversali.rrcd1.Fields("idconto").Value = C_tipoanagrafica
            ' idconto1 is derived from the account just assigned, read back from the field, so
            ' both columns are written together by the one Update call.
            ModuliUniversali.rrcd1.Fields("idconto1").Value = funzioni.Conto_Collegato(ModuliUniversali.rrcd1.Fields("idconto").Value)
            ModuliUniversali.rrcd1.Update()
            ' rrcd1 is shared through ModuliUniversali; it is closed after each write, because an
            ' ADODB recordset that is still open cannot be opened again.
            ModuliUniversali.Close_rrcd()
        End If
        If OrigineDatiConti = 1 Then
            ModuliUniversali.rrcd1.Open("Select * from bustetabellacontiutili  where id = " & id_tabella, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ModuliUniversali.rrcd1.MoveFirst()
            ModuliUniversali.rrcd1.Fields("idconto").Value = C_tipoanagrafica
            ModuliUniversali.rrcd1.Fields("idconto1").Value = funzioni.Conto_Collegato(ModuliUniversali.rrcd1.Fields("idconto").Value)
            ModuliUniversali.rrcd1.Update()
            ModuliUniversali.Close_rrcd()
        End If
        If OrigineDatiConti = 2 Then
            ModuliUniversali.rrcd1.Open("Select * from tabellacontiutiliTransfersHQ  where id = " & id_tabella, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ModuliUniversali.rrcd1.MoveFirst()
            ModuliUniversali.rrcd1.Fields("idconto").Value = C_tipoanagrafica
            ModuliUniversali.rrcd1.Fields("idconto1").Value = funzioni.Conto_Collegato(ModuliUniversali.rrcd1.Fields("idconto").Value)
            ModuliUniversali.rrcd1.Update()
            ModuliUniversali.Close_rrcd()
        End If
        If OrigineDatiConti = 3 Then
            ModuliUniversali.rrcd1.Open("Select * from tabellacontiutilicontributi  where id = " & id_tabella, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ModuliUniversali.rrcd1.MoveFirst()
            ModuliUniversali.rrcd1.Fields("idconto").Value = C_tipoanagrafica
            ModuliUniversali.rrcd1.Fields("idconto1").Value = funzioni.Conto_Collegato(ModuliUniversali.rrcd1.Fields("idconto").Value)
            ModuliUniversali.rrcd1.Update()
            ModuliUniversali.Close_rrcd()
        End If
        ' The reload uses ADO.NET through cs rather than rrcd1. Command04 is created here, and
        ' Command18_Click later reuses the same field without creating its own.
        Apri_Cs()
        Command04 = cs.CreateCommand
        ' Label14 names the table now shown and Command18 names the table its next click switches
        ' to. For example, with the selector at 2 the grid shows the transfers table and the
        ' button offers contributi (3).
        Select Case OrigineDatiConti
            Case 1
                Label14.Text = "Tabella Conti Buste paga"
                Command18.Text = "Tabella Conti Trasf. Fondi"

                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (bustetabellacontiutili AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                ' The query behind the grid is kept in StringaExportDataGrid4, so that field
                ' always matches the rows last loaded.
                StringaExportDataGrid4 = Command04.CommandText
                ' Cleared before Load so rows from the previous table or the previous load are not
                ' merged with the new ones.
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                ' ReadOnly is lifted only while the new source is bound and is set back right
                ' after, so the grid stays read-only between reloads.
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
                ' Leaves early when IsNothing.IsNt reports the row count as empty. That skips the
                ' label texts, the resize, the Frame2 disabling and the cursor reset at the end of
                ' the method.
                If IsNothing.IsNt(DataGrid4.Rows.Count) = True Then Exit Sub
                ' From here to the end of the method any runtime error is skipped, including a
                ' failure of the second load below.
                On Error Resume Next
                PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
                ' Reset first so that, when there is no current row and reading CurrentRow.Index
                ' fails, the skipped assignment leaves PosDgv4 at 0.
                PosDgv4 = 0
                PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
                ' After the positions are recorded, the same query runs a second time, so the grid
                ' is bound again to the same rows.
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (bustetabellacontiutili AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 2
                Label14.Text = "Tabella Conti Trasf. Fondi"
                Command18.Text = "Tabella Conti contributi"

                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutiliTransfersHQ AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
                If IsNothing.IsNt(DataGrid4.Rows.Count) = True Then Exit Sub
                On Error Resume Next
                PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
                PosDgv4 = 0
                PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutiliTransfersHQ AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 3
                Label14.Text = "Tabella Conti contributi"
                Command18.Text = "Tabella Conti Anagrafiche"

                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutilicontributi AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
                If IsNothing.IsNt(DataGrid4.Rows.Count) = True Then Exit Sub
                On Error Resume Next
                PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
                PosDgv4 = 0
                PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutilicontributi AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 0
                Label14.Text = "Tabella Conti Anagrafiche"
                Command18.Text = "Tabella Conti Buste paga"

                ' Case 0 reads tipoanagrafica, whose key and text columns are IdTipoAnagrafica and
                ' TipoAnagrafe and whose rows are ordered by key. The other three tables use Id
                ' and description and are ordered by description, so the grid's columns differ by
                ' table.
                Command04.CommandText = "SELECT T.IdTipoAnagrafica, T.TipoAnagrafe, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.IdTipoAnagrafica"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
                If IsNothing.IsNt(DataGrid4.Rows.Count) = True Then Exit Sub
                On Error Resume Next
                PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
                PosDgv4 = 0
                PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
                Command04.CommandText = "SELECT T.IdTipoAnagrafica, T.TipoAnagrafe, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.IdTipoAnagrafica"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
        End Select
        ' Prompts the user to double-click to correct data, and resets the selection text.
        tipoanagrafe.Text = "Doppio click sui dati per correggerli"
        DCBitem2.Text = "Seleziona"
        On Error Resume Next
        On Error Resume Next
        ' Positions are taken again after the final reload, with errors still skipped; PosDgv4
        ' again falls back to 0 when no row is current.
        PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv4 = 0
        PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
        ' Runs after every rebinding, here and in Command18_Click, because the column set changes
        ' with the table loaded.
        Ridimensiona_tipo_anagrafica()
        ' Frame2 is disabled once the save and reload are done, and nothing here enables it again.
        Frame2.Enabled = False
        Command14.Enabled = False
        ' Restores the default cursor; this method itself never switches to the wait cursor.
        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Switches the grid to the next table in the cycle 0,1,2,3,0 and reloads it. The handler uses
    ''' the Command04 field as it stands and never calls Apri_Cs or CreateCommand itself, so
    ''' Command04 must already be assigned when it runs.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Controllo.Text = OrigineDatiConti
        ' Errors are skipped for the whole method. A failing query therefore leaves the labels and
        ' OrigineDatiConti already changed while the grid keeps its old rows.
        On Error Resume Next
        ' The positions are taken from the table being left, before the new rows are bound.
        PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv4 = 0
        PosDgv4 = DataGrid4.CurrentRow.Index   'riposiziono 
        ' Cases match the old value and each sets the next one. For example, from 1 the selector
        ' becomes 2, Label14 shows the transfers table and the button offers contributi, which
        ' follows 2. A value outside 0 to 3 changes nothing but the Controllo text.
        Select Case OrigineDatiConti
            Case 3
                Label14.Text = "Tabella Conti Anagrafiche"
                Command18.Text = "Tabella Conti Buste paga"
                OrigineDatiConti = 0
                Controllo.Text = OrigineDatiConti
                Command04.CommandText = "SELECT T.IdTipoAnagrafica, T.TipoAnagrafe, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.IdTipoAnagrafica"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 2
                Label14.Text = "Tabella Conti contributi"
                Command18.Text = "Tabella Conti Anagrafiche"
                OrigineDatiConti = 3
                Controllo.Text = OrigineDatiConti
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutilicontributi AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 1
                Label14.Text = "Tabella Conti Trasf. Fondi"
                Command18.Text = "Tabella Conti contributi"
                OrigineDatiConti = 2
                Controllo.Text = OrigineDatiConti
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutiliTransfersHQ AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
            Case 0
                Label14.Text = "Tabella Conti Buste paga"
                Command18.Text = "Tabella Conti Trasf. Fondi"
                ' In this case Controllo is written before the selector changes, so it shows 0
                ' rather than the new value 1.
                Controllo.Text = OrigineDatiConti
                OrigineDatiConti = 1
                Command04.CommandText = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (bustetabellacontiutili AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
                StringaExportDataGrid4 = Command04.CommandText
                tipo_anagrafica.Clear()
                tipo_anagrafica.Load(Command04.ExecuteReader)
                Command04.Dispose()
                DataGrid4.InitializeLifetimeService()
                DataGrid4.ReadOnly = False
                DataGrid4.DataSource = tipo_anagrafica
                DataGrid4.Refresh()
                DataGrid4.ReadOnly = True
        End Select
        ' Re-lays out the grid after it was bound to a different table.
        Ridimensiona_tipo_anagrafica()
    End Sub

    ''' <summary>
    ''' Shows the wait cursor while TreatForms.LoadForm opens the form named caricasedecentrale.
    ''' This form is then hidden rather than closed, so the form object and its fields remain.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Cursor = Cursors.WaitCursor
        TreatForms.LoadForm("caricasedecentrale", True)
        Cursor = Cursors.Default
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as Command2_Click, for the form named IndirizzoCogeSuServer: wait cursor while
    ''' loading, then this form is hidden, not closed.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Cursor = Cursors.WaitCursor
        TreatForms.LoadForm("IndirizzoCogeSuServer", True)
        Cursor = Cursors.Default
        Me.Hide()
    End Sub
End Class
