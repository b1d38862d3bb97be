' Sets up a settings form for the accounting link: on load it turns option flags from
' TabellaUilityConti and datiGenerali into check box states, creating some missing flag rows with
' default values, then fills the account and VAT selectors and loads the mapping grids.
' Ridimensiona_tabellacontiutili, ridimensionaPers and Ridimensiona_tipo_anagrafica each run a
' query on the shared connection cs, bind the result through a BindingSource, hide key columns and
' size the visible ones, and keep their SQL text in a shared string. Flag reads go through the ADO
' connection cn and, for most flags, the shared recordset rrcd1, which must be closed before it is
' reopened. Committing an account in DCBitems4 writes it, with its linked account from
' Conto_Collegato, into the BusteTabellaContiUtili row named by id_tabella.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each check box gets a default before its row is read, so a missing row or an unmatched value
    ''' leaves that default. Numeric flags become check states by multiplying by -1: a stored -1
    ''' gives 1 (Checked) and 0 gives 0 (Unchecked).
    ''' </summary>
    Private Sub Avvio_Sitgen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim rrcd As ADODB.Recordset

        'gestione valuta europea
        Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Check10, Check11 and Check12 all start unchecked, and the reads below can only check
        ' them.
        Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
        Check12.CheckState = System.Windows.Forms.CheckState.Unchecked

        rrcd = New ADODB.Recordset
        With rrcd
            ' Row 8 holds a three-way setting in Lunghezza: -1 checks Check10, -2 checks Check11,
            ' and any other value, including the 0 written when the row is created, checks
            ' neither.
            rrcd.Open("select * from TabellaUilityConti where id = 8", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd.EOF = True Then
                rrcd.AddNew()
                rrcd.Fields("id").Value = 8
                rrcd.Fields("Lunghezza").Value = 0
                rrcd.Fields("descrizione").Value = "Usa InforEuro"
                rrcd.Update()
            Else
                If rrcd.Fields("Lunghezza").Value = -2 Then
                    '1 not checked
                    '2  checked
                    Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Check11.CheckState = System.Windows.Forms.CheckState.Checked
                End If
                If rrcd.Fields("Lunghezza").Value = -1 Then
                    '1   checked
                    '2   not checked
                    Check10.CheckState = System.Windows.Forms.CheckState.Checked
                    Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
            End If
            rrcd.Close()
        End With
        ' Check12 depends only on F_UsaBadge(9), not on a table read.
        If F_UsaBadge(9) = True Then
            Check12.CheckState = System.Windows.Forms.CheckState.Checked
        End If


        ' Until the next On Error statement, a failure shows its message and resumes at the
        ' following statement.
        On Error GoTo errori

        Dim lettera_pval As String
        ' The Like '%.0' pattern keeps accounts whose Contoreport ends in ".0" out of every
        ' account list built below.
        lettera_pval = ".0"

        ' Each list offers accounts of project 10000001 that are not yet used in a given mapping
        ' table; the shown text joins NomeConto and Contoreport with a space, and IdConto is the
        ' value.
        TblInput = "SELECT "
        TblInput += " Conti.IdConto,"
        TblInput += " Conti.NomeConto + ' ' + Conti.Contoreport as NomeConto"

        TblInput += " FROM conti "
        TblInput += "  Where  "
        TblInput += " (IDProgetto = 10000001)"
        TblInput += " and  not"
        TblInput += " (contoreport  Like '%" & lettera_pval & "')"
        ' DCBItem1 leaves out accounts already used in tipoanagrafica.
        TblInput += " and not exists (select idconto from tipoanagrafica where idconto = conti.idconto)"
        TblInput += " ORDER BY "
        TblInput += " NomeConto"
        CaricaCB(DCBItem1, TblInput, "NomeConto", "IdConto")


        TblInput = "SELECT "
        TblInput += " Conti.IdConto,"
        TblInput += " Conti.NomeConto + ' ' + Conti.Contoreport as NomeConto"

        TblInput += " FROM conti "
        TblInput += "  Where  "
        TblInput += " (IDProgetto = 10000001)"
        TblInput += " and  not"
        TblInput += " (contoreport  Like '%" & lettera_pval & "')"
        ' DCBitem2 leaves out accounts already used in tabellacontiutili.
        TblInput += " and not exists (select idconto from tabellacontiutili where idconto = conti.idconto)"
        TblInput += " ORDER BY "
        TblInput += " NomeConto"
        CaricaCB(DCBitem2, TblInput, "NomeConto", "IdConto")

        ' Errors from here to the end of the method are skipped silently, so the errori handler
        ' only reports failures in the two lists above.
        On Error Resume Next

        TblInput = "SELECT "
        TblInput += " Conti.IdConto,"
        TblInput += " Conti.NomeConto + ' ' + Conti.Contoreport as NomeConto"

        TblInput += " FROM conti "
        TblInput += "  Where  "
        TblInput += " (IDProgetto = 10000001)"
        TblInput += " and  not"
        TblInput += " (contoreport  Like '%" & lettera_pval & "')"
        TblInput += " and not exists (select idconto from TabellaContiUtiliTransfersHq where idconto = conti.idconto)"
        TblInput += " ORDER BY "
        TblInput += " NomeConto"
        CaricaCB(DCBitems4, TblInput, "NomeConto", "IdConto")




        ' TblInput still holds the TabellaContiUtiliTransfersHq query, so DCBItems3 gets the same
        ' entries as DCBitems4.
        CaricaCB(DCBItems3, TblInput, "NomeConto", "IdConto")
        DCBItems3.Refresh()

        sql = "SELECT IdAutoNumber,  Descrizione"
        sql = sql & " From IvaTrattamento"
        ' Row 1 and treatments whose Sigla starts with IV are left out of the VAT list.
        sql = sql & " where idautonumber > 1 and not sigla like 'IV%'"
        sql = sql & " ORDER BY Descrizione"
        CaricaCB(DCBitem5, sql, "Descrizione", "IdAutoNumber")
        DCBitem5.Refresh()
        ' The selector text and the Aliquota, Detrazione and Sigla boxes all come from the same
        ' standard treatment id, read field by field through CaricaValore.
        C_TraIva = Id_TraIvaStandard()
        DCBitem5.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_TraIva)
        Aliquota.Text = FormatNumber(CaricaValore("IvaTrattamento", "Aliquota", "idautonumber", C_TraIva))
        Detrazione.Text = FormatNumber(CaricaValore("IvaTrattamento", "quotadetrazione", "idautonumber", C_TraIva))
        Sigla.Text = CaricaValore("IvaTrattamento", "Sigla", "idautonumber", C_TraIva)

        ' OrigineDatiConti 1 makes Ridimensiona_tipo_anagrafica read bustetabellacontiutili;
        ' Controllo later displays this value.
        OrigineDatiConti = 1

        Id_sede = 1
        Sede_contabilita_aperta()

        Dim RR As New ADODB.Recordset
        With RR

            ' A missing Sede Amministrativa row is created with Contatore 0 and Check6 is left
            ' unchanged; otherwise Contatore -1 checks it.
            .Open("select * from datiGenerali where descrizione ='Sede Amministrativa'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = True Then
                .AddNew()
                .Fields("descrizione").Value = "Sede Amministrativa"
                .Fields("Contatore").Value = 0
                .Update()
            Else
                Check6.CheckState = .Fields("Contatore").Value * -1
            End If
            .Close()
        End With



        With RR
            ' Row 7 is created without a Lunghezza value; Check9 is set from Lunghezza only when
            ' IsNt returns False for it.
            .Open("select * from TabellaUilityConti where id = 7", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = True Then
                .AddNew()
                .Fields("id").Value = 7
                .Fields("descrizione").Value = "Esporta solo registrazioni di loco"
                .Update()
            Else
                ' After either branch the recordset sits on row 7, so the single Lunghezza read
                ' below serves both the new-row and existing-row paths.
                .MoveFirst()
            End If

            If Not IsNt(.Fields("Lunghezza").Value) Then Check9.CheckState = .Fields("Lunghezza").Value * -1

            .Close()

        End With

        Label14.Text = "Tabella Conti Anagrafiche"
        Command18.Text = "Tabella Conti Buste paga"
        Controllo.Text = OrigineDatiConti

        ' rrcd1 is shared, so each read closes it before the next Open, since ADO refuses to open
        ' a recordset that is already open.
        rrcd1.Open("select * from TabellaUilityConti where id = 5", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields("id").Value = 5
            ' A new row 5 gets Lunghezza 0, which matches the unchecked Check7.
            rrcd1.Fields("Lunghezza").Value = 0
            Check7.CheckState = System.Windows.Forms.CheckState.Unchecked
            rrcd1.Fields("descrizione").Value = "Budget Ong Automatico"
            rrcd1.Update()
            rrcd1.Close()
        Else
            Check7.CheckState = rrcd1.Fields("Lunghezza").Value * -1
        End If

        rrcd1.Close()
        ' datiGenerali rows 6 to 10 and 15 are only read, never created; a missing row keeps the
        ' default set just before the check.
        rrcd1.Open("select * from datiGenerali where id = 6", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        If rrcd1.EOF = False Then Check2.CheckState = rrcd1.Fields("Contatore").Value * -1


        rrcd1.Close()
        rrcd1.Open("select * from datiGenerali where id = 7", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Check3 is the only one of these that defaults to checked when its row is absent.
        Check3.CheckState = System.Windows.Forms.CheckState.Checked
        If rrcd1.EOF = False Then Check3.CheckState = rrcd1.Fields("Contatore").Value * -1

        rrcd1.Close()
        rrcd1.Open("select * from datiGenerali where id = 8", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        If rrcd1.EOF = False Then Check1.CheckState = rrcd1.Fields("Contatore").Value * -1

        rrcd1.Close()
        rrcd1.Open("select * from datiGenerali where id = 9", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
        If rrcd1.EOF = False Then Check4.CheckState = rrcd1.Fields("Contatore").Value * -1

        rrcd1.Close()
        rrcd1.Open("select * from datiGenerali where id = 10", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
        If rrcd1.EOF = False Then Check5.CheckState = rrcd1.Fields("Contatore").Value * -1

        rrcd1.Close()
        rrcd1.Open("select * from datiGenerali where id = 15", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
        If rrcd1.EOF = False Then Check13.CheckState = rrcd1.Fields("Contatore").Value * -1

        rrcd1.Close()

        ' The grids load after OrigineDatiConti is set, because Ridimensiona_tipo_anagrafica picks
        ' its query from it.
        Ridimensiona_tipo_anagrafica()
        Ridimensiona_tabellacontiutili()
        ridimensiona()
        ridimensionaPers()
        SSTab1.SelectedTab = _SSTab1_TabPage1
        Exit Sub
' Resume Next continues after the failing statement, so one bad query does not stop the rest of
' the loading.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies Nome_Azienda into Combo8 and ignores any error.
    ''' </summary>
    Private Sub Sede_contabilita_aperta()
        On Error Resume Next
        Combo8.Text = Nome_Azienda
    End Sub

    ''' <summary>
    ''' Fills DataGrid2 from TabellaContiUtili in Id order. The left joins keep rows that lack a
    ''' project, group or account, leaving blanks in those columns.
    ''' </summary>
    Private Sub Ridimensiona_tabellacontiutili()
        Dim Tabellone As DataTable
        Dim Sorgente As BindingSource

        Apri_Cs()
        On Error GoTo errori


        Command02 = cs.CreateCommand

        Command02.CommandText = "SELECT T.ID, T.Description, C.NomeConto, P.Type, P.Number,T.idconto,T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli  FROM (( TabellaContiUtili AS T left JOIN progetti as P ON T.IdProgetto = P.ID) left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo) left JOIN conti AS C  ON T.IDConto = C.IdConto order by T.Id"
        StringaExportDataGrid2 = Command02.CommandText

        Tabellone = New DataTable
        Tabellone.Clear()

        ' Load reads the whole result before the command is disposed and cs closed; the DataTable
        ' keeps the rows after the connection closes.
        Tabellone.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Sorgente = New BindingSource(Tabellone, Nothing)
        ' ReadOnly is lifted while binding and set again afterwards, so the user sees a read-only
        ' grid.
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Sorgente

        DataGrid2.AutoResizeColumns()
        DataGrid2.AutoResizeRows()

        cs.Close()


        DataGrid2.Refresh()

        DataGrid2.ReadOnly = True


        ' Column setup errors are skipped, so a result with fewer columns only misses the settings
        ' for the absent indexes.
        On Error Resume Next

        ' Indexes follow the SELECT order: 0 ID, 1 Description, 2 NomeConto, 3 Type, 4 Number, 5
        ' idconto, 6 idconto1, 7 idgruppo, 8 dettagli. Only columns 1 and 2 stay visible.
        DataGrid2.Columns(0).Visible = False

        For i = 1 To 4
            DataGrid2.Columns(i).ReadOnly = True
        Next


        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 180


        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 270
        DataGrid2.Columns(3).HeaderText = "Progetto"

        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(5).Visible = False
        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Visible = False

        DataGrid2.Columns(8).HeaderText = "Piano dei conti"
        DataGrid2.Columns(8).Visible = False
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Fills DataGridPersonale from BusteTabellaContiUtili in ID order. The rows go into the
    ''' class-level elencoP rather than a local table, so they stay reachable from other methods.
    ''' </summary>
    Private Sub ridimensionaPers()
        Dim Sorgente As BindingSource

        On Error Resume Next
        sql = "SELECT B.ID, B.Description, C.NomeConto, Progetti.Description,C.idconto, B.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli  FROM ((BusteTabellaContiUtili AS B LEFT JOIN conti AS C ON B.IDConto = C.IdConto) LEFT JOIN Progetti ON B.IdProgetto = Progetti.ID) left join gruppicoge on B.idconto1 = gruppicoge.idgruppo order by B.ID"

        Apri_Cs()
        elencoP = New DataTable
        On Error GoTo errori
        StringaExportDataGridPersonale = sql
        Apri_Cs()

        Command0e = cs.CreateCommand
        Command0e.CommandText = sql

        StringaExportDataGridPersonale = Command0e.CommandText

        elencoP.Clear()

        elencoP.Load(Command0e.ExecuteReader)
        Command0e.Dispose()

        DataGridPersonale.InitializeLifetimeService()
        DataGridPersonale.ReadOnly = False
        Sorgente = New BindingSource(elencoP, Nothing)
        DataGridPersonale.DataSource = Sorgente

        DataGridPersonale.AutoResizeColumns()
        DataGridPersonale.AutoResizeRows()


        DataGridPersonale.ReadOnly = True

        cs.Close()


        ' Indexes follow the SELECT order: 0 B.ID, 1 B.Description, 2 NomeConto, 3
        ' Progetti.Description, 4 idconto, 5 idconto1, 6 idgruppo, 7 dettagli. The settings below
        ' leave only columns 1 and 2 visible.
        DataGridPersonale.Columns(0).Visible = False
        ' Every column after the key becomes read-only, whatever the column count.
        For i = 1 To (DataGridPersonale.Columns.Count - 1)
            DataGridPersonale.Columns(i).ReadOnly = True
        Next

        DataGridPersonale.AutoResizeColumns()
        DataGridPersonale.AutoResizeRows()

        DataGridPersonale.Columns(1).HeaderText = "Descrizione"
        DataGridPersonale.Columns(1).Width = 120
        DataGridPersonale.Columns(2).HeaderText = "Conto"
        DataGridPersonale.Columns(2).Width = 270
        DataGridPersonale.Columns(3).HeaderText = "Progetto"

        DataGridPersonale.Columns(3).Visible = False
        DataGridPersonale.Columns(4).Visible = False
        DataGridPersonale.Columns(5).Visible = False
        DataGridPersonale.Columns(6).Visible = False
        DataGridPersonale.Columns(7).Visible = False
        On Error Resume Next
        If Not IsNt(Absolute_Position) Then
        End If
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub Avvio_Sitgen_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    ''' <summary>
    ''' Fills DataGrid4 from one of four mapping tables chosen by OrigineDatiConti. Each is
    ''' left-joined to conti and gruppicoge, so rows with no linked account or group still show.
    ''' </summary>
    Private Sub Ridimensiona_tipo_anagrafica()
        Dim Tabellone As DataTable
        Dim Sorgente As BindingSource

        Apri_Cs()


        tipo_anagr = New DataTable
        ' 0 and any unlisted value read tipoanagrafica in id order; 1 reads
        ' bustetabellacontiutili, 2 tabellacontiutiliTransfersHQ and 3
        ' tabellacontiutilicontributi, each in description order. All four return seven columns in
        ' the same order (key, description, idconto, NomeConto, idconto1, idgruppo, dettagli), so
        ' one layout fits every source.
        Select Case OrigineDatiConti
            Case 0
                sql = "SELECT T.IdTipoAnagrafica, T.TipoAnagrafe, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.IdTipoAnagrafica"
            Case 1
                sql = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (bustetabellacontiutili AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
            Case 2
                sql = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutiliTransfersHQ AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
            Case 3
                sql = "SELECT T.Id, T.description, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tabellacontiutilicontributi AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.Description"
            Case Else
                sql = "SELECT T.IdTipoAnagrafica, T.TipoAnagrafe, T.idconto,C.NomeConto, T.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli FROM (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) left join gruppicoge on T.idconto1 = gruppicoge.idgruppo order by T.IdTipoAnagrafica"
        End Select


        On Error GoTo errori
        StringaExportDataGrid4 = sql
        Apri_Cs()
        Command04 = cs.CreateCommand
        Command04.CommandText = sql

        StringaExportDataGrid4 = Command04.CommandText

        Tabellone = New DataTable
        Tabellone.Clear()

        Tabellone.Load(Command04.ExecuteReader)
        Command04.Dispose()

        DataGrid4.InitializeLifetimeService()
        DataGrid4.ReadOnly = False
        Sorgente = New BindingSource(Tabellone, Nothing)
        DataGrid4.DataSource = Sorgente

        DataGrid4.AutoResizeColumns()
        DataGrid4.AutoResizeRows()


        DataGrid4.ReadOnly = True

        cs.Close()


        DataGrid4.Refresh()

        DataGrid4.ReadOnly = True

        DataGrid4.Columns(0).Visible = False
        For i = 1 To (DataGrid4.ColumnCount - 1)
            DataGrid4.Columns(i).ReadOnly = True
        Next

        DataGrid4.AutoResizeColumns()
        DataGrid4.AutoResizeRows()
        ' Each guard checks that a column exists before touching it: ColumnCount - 1 > k holds
        ' when there are at least k + 2 columns, so column 3 is sized only when ColumnCount is 4
        ' or more. With seven columns every guard passes and only columns 1 and 3 stay visible.
        If DataGrid4.ColumnCount - 1 > 0 Then
            DataGrid4.Columns(1).Width = 180
        End If
        If DataGrid4.ColumnCount - 1 > 1 Then
            DataGrid4.Columns(2).Visible = False
        End If
        If DataGrid4.ColumnCount - 1 > 2 Then
            DataGrid4.Columns(3).Width = 270

        End If
        If DataGrid4.ColumnCount - 1 > 3 Then
            DataGrid4.Columns(4).Visible = False
        End If
        If DataGrid4.ColumnCount - 1 > 4 Then
            DataGrid4.Columns(5).Visible = False
        End If
        If DataGrid4.ColumnCount - 1 > 5 Then
            DataGrid4.Columns(6).Visible = False
        End If

        On Error Resume Next

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Saves the account committed in DCBitems4 into the BusteTabellaContiUtili row id_tabella,
    ''' along with the linked account that Conto_Collegato derives from it, then locks the selector.
    ''' </summary>
    Private Sub DCBItems4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBitems4.SelectionChangeCommitted
        ' A commit with no selected value changes nothing.
        If DCBitems4.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Conto = DCBitems4.SelectedValue
        ' DCBItem1 takes the chosen account's text even when nothing is saved below.
        DCBItem1.Text = DCBitems4.GetItemText(DCBitems4.SelectedItem)

        If Not IsNt(C_Conto) Then
            ' Without a target row id, nothing is written and the selector stays enabled.
            If IsNt(id_tabella) Then
                Exit Sub
            End If

            ' If the row is missing or cannot be saved, the error is shown, the recordset is
            ' closed and the selector and form below are left as they are.
            On Error GoTo errori
            rrcd1.Open("Select * from BusteTabellaContiUtili  where id = " & id_tabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()

            rrcd1.Fields("idconto").Value = C_Conto
            ' idconto1 is derived from the idconto just written, so both fields reflect the same
            ' selection.
            rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Update()


            Close_rrcd()
            ' After a save the selector shows Seleziona and is disabled, the form is enabled again
            ' and the default cursor comes back.
            DCBitems4.Text = "Seleziona"
            DCBitems4.Enabled = False
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume chiudi
chiudi:
        On Error Resume Next
        ' CancelUpdate drops any pending edit before the close, so a failed Update leaves no
        ' half-changed row in the recordset.
        rrcd1.CancelUpdate()
        Close_rrcd()
    End Sub
End Class
