' Builds a scratch table of closing entries for this workstation, shows it in DataGridCPO for
' ticking and editing, and totals the ticked rows. The button handler drops and recreates the
' table, then calls CaricaChiusureCPONEW only if both transitory accounts resolve. The two balance
' functions read the current row of the shared recordset rrcd1 and sum matching partitadoppia
' entries dated before DataFine. RidimensionaCPO binds the table, joined to its lookup tables, to
' the grid and lays out the columns by position. CalcolaTotaliCPO and Prepara_inserimentoCPO act
' on the same table, so it must exist before they run.
Imports System.Data.SqlClient
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click


        On Error Resume Next
        ' Exits only when both the project and the account are empty; one of them is enough to go
        ' on.
        If IsNt(C_Progetto) And IsNt(C_ContoF) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub

        On Error Resume Next
        ' Each machine gets its own table because the name ends with NomePc, so two workstations
        ' never share rows.
        NomeTabellaCPO = "ChiusuraOng" & NomePc

        ' The table is dropped before it is created; if it does not exist yet the drop fails and
        ' On Error Resume Next skips it.
        cn.Execute("drop table " & NomeTabellaCPO)
        sql = "CREATE TABLE [" & NomeTabellaCPO & "] ("

        ' The identity value becomes grid column 0, which RidimensionaCPO hides.
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) Not NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"

        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"

        sql = sql & vbCrLf & "  [SaldoOngValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [SaldoOng] [Decimal] (18,2)  NULL ,"

        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        ' Spunta is never null and starts at 0, so the "not spunta = 0" filter in CalcolaTotaliCPO
        ' counts only rows ticked by the user.
        sql = sql & vbCrLf & "  [Spunta] [Bit] Not NULL Default '0' ,"

        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"



        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' The table has already been created here; if the economic transitory account is missing,
        ' the form closes with that table still present and nothing loaded.
        If IsNt(F_IdContoTransitorioE()) = True Then
            MsgBox(S_WarnTransitorioEco())
            Me.Close()
            Exit Sub
        End If

        ' -----------------TRANSITORIO PAT

        If IsNt(F_IdContoTransitorio()) = True Then
            MsgBox(S_WarnTransitorioPatr())
            Me.Close()
            Exit Sub
        End If
        ' Reached only when both transitory account lookups return a value.
        CaricaChiusureCPONEW()

    End Sub


    ''' <summary>
    ''' Returns the balance in the row's own currency (deposits minus withdrawals) for the account,
    ''' currency, group and both sedi of the current rrcd1 row, so rrcd1 must be open and positioned
    ''' on a row. Returns 0 when DataFine is empty, no row comes back or the SUM is null. Example:
    ''' matching entries of 500 deposited and 200 withdrawn give 300.
    ''' </summary>
    Private Function F_SaldoOngCPOValutaCPO() As Double
        F_SaldoOngCPOValutaCPO = 0
        If IsNt(DataFine.Text) Then Exit Function

        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"

        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        ' Badge and contact filters are added only when the row has a value; a row with a null
        ' badge sums entries across every badge.
        If IsNt(rrcd1.Fields("Badge").Value) = False Then
            ' Single quotes are doubled so a badge such as O'Neil stays inside the string literal.
            sql = sql & vbCrLf & "       and p.badge = '" & Replace(CStr(rrcd1.Fields("Badge").Value), "'", "''") & "'"
        End If
        If IsNt(rrcd1.Fields("idContatto").Value) = False Then sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value

        ' The comparison is strictly less than the value MinoreStringaData builds from DataFine.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))

        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            ' A SUM over no matching rows comes back as null, which leaves the result at 0.
            If IsNt(rs.Fields("Valore").Value) = False Then F_SaldoOngCPOValutaCPO = rs.Fields("Valore").Value
        End If

        rs.Close()


    End Function
    ''' <summary>
    ''' Same filters and date bound as F_SaldoOngCPOValutaCPO, but it sums the euro columns, so the
    ''' two results differ whenever the row's currency is not the euro.
    ''' </summary>
    Private Function F_SaldoOngCPO() As Double

        F_SaldoOngCPO = 0
        If IsNt(DataFine.Text) Then Exit Function

        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        If IsNt(rrcd1.Fields("Badge").Value) = False Then sql = sql & vbCrLf & "       and p.badge = '" & Replace(CStr(rrcd1.Fields("Badge").Value), "'", "''") & "'"
        If IsNt(rrcd1.Fields("idContatto").Value) = False Then sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value


        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))


        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Valore").Value) = False Then F_SaldoOngCPO = rs.Fields("Valore").Value
        End If

        rs.Close()

    End Function

    ''' <summary>
    ''' Reloads the scratch table into DataGridCPO and then sets editability, colours, formats and
    ''' widths by column index. The index layout depends on the SELECT order: 0 IDTransazione, 1
    ''' budgetitem, 2 Spunta, 3 to 5 account, contact and currency names, 6 to 9 currency and euro
    ''' amounts, 10 and 11 DValuta and AValuta, 12 and 13 the Ong balances, 14 to 21 ids, 22 Comp,
    ''' 23 Field, 24 Badge, 25 TitoloBreve, for 26 columns.
    ''' </summary>
    Private Sub RidimensionaCPO()
        ' Any step that fails, such as an index beyond the column count, is skipped and the rest
        ' of the layout still runs.
        On Error Resume Next

        sql = "select IDTransazione,"
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaCPO & ".Spunta) as Bit) As Spunta ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "  valute.descrizione ,"
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        sql = sql & vbCrLf & "  DValuta ,"
        sql = sql & vbCrLf & "  AValuta , "

        sql = sql & vbCrLf & "  SaldoOngValuta,"
        sql = sql & vbCrLf & "  SaldoOng,"

        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdProgetto  ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".idgruppo ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IDConto,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IDContatto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdValuta,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdSedeAmm,"
        sql = sql & vbCrLf & " E.città as Comp,"
        sql = sql & vbCrLf & " EE.città as Field,"
        ' When a contact with the same badge exists, the badge is shown as that contact's name
        ' plus the badge; otherwise the bare badge is shown.
        sql = sql & vbCrLf & "CASE WHEN C.NomeSocietà IS NULL THEN " & NomeTabellaCPO & ".badge   Else C.NomeSocietà+' - '+" & NomeTabellaCPO & ".badge END AS Badge,"
        sql = sql & vbCrLf & "  TitoloBreve"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ""
        ' The inner joins drop rows whose account, group, currency, sede or reporting project has
        ' no match, so such rows never appear in the grid; contact and badge use left joins and
        ' keep rows without a match.
        sql = sql & vbCrLf & "  inner join conti on  " & NomeTabellaCPO & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti on " & NomeTabellaCPO & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge on " & NomeTabellaCPO & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute on " & NomeTabellaCPO & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join Elencosedi E on " & NomeTabellaCPO & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  inner join Elencosedi EE on " & NomeTabellaCPO & ".idsedeAmm = EE.idsede"
        sql = sql & vbCrLf & "  inner join Progetti PP on " & NomeTabellaCPO & ".idprogettorendiconto = PP.id"
        sql = sql & vbCrLf & "  left join contatti C on " & NomeTabellaCPO & ".Badge = C.Badge"


        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà "

        Apri_Cs()
        Dim dt As New System.Data.DataTable
        Dim bindingSource1 As System.Windows.Forms.BindingSource
        CommandCPO = cs.CreateCommand
        CommandCPO.CommandText = sql
        ' The query text is kept in StringaExportCPO1.
        StringaExportCPO1 = CommandCPO.CommandText
        dt.Clear()
        dt.Load(CommandCPO.ExecuteReader)

        CommandCPO.Dispose()
        Me.DataGridCPO.InitializeLifetimeService()
        bindingSource1 = New System.Windows.Forms.BindingSource(dt, Nothing)
        Me.DataGridCPO.ReadOnly = False
        Me.DataGridCPO.DataSource = bindingSource1

        ' ----- cellyle filtro
        If DataGridCPO.DataSource IsNot Nothing Then
            For Each c As System.Windows.Forms.DataGridViewColumn In Me.DataGridCPO.Columns
                ' Each header is replaced by an auto-filter header cell built from the existing
                ' header cell.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If

        ' -----
        Me.DataGridCPO.RowTemplate.Height = 18
        Cs_close(cs, CommandCPO)

        Me.DataGridCPO.ReadOnly = False

        ' ----------- Sistema colore
        On Error Resume Next
        With Me.DataGridCPO
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' The cyan columns (Spunta and the four amounts) are the same ones left editable
            ' below.
            .Columns(2).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(6).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(7).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(8).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(9).DefaultCellStyle.BackColor = Color.LightCyan
            .Refresh()

        End With

        ' ----------- Blocca colonne

        For i = 0 To 1
            Me.DataGridCPO.Columns(i).ReadOnly = True
        Next

        For i = 2 To 2
            Me.DataGridCPO.Columns(i).ReadOnly = False
        Next

        For i = 3 To 5
            Me.DataGridCPO.Columns(i).ReadOnly = True
        Next

        For i = 6 To 9
            Me.DataGridCPO.Columns(i).ReadOnly = False
        Next

        For i = 10 To DataGridCPO.Columns.Count - 1
            Me.DataGridCPO.Columns(i).ReadOnly = True
        Next

        ' The identity column stays in the grid but is hidden.
        Me.DataGridCPO.Columns(0).Visible = False

        Me.DataGridCPO.Columns(1).Width = 90
        Me.DataGridCPO.Columns(2).Width = 70
        Me.DataGridCPO.Columns(3).Width = 250
        Me.DataGridCPO.Columns(4).Width = 200

        Me.DataGridCPO.Columns(6).Width = 100
        Me.DataGridCPO.Columns(7).Width = 100
        Me.DataGridCPO.Columns(8).Width = 100
        Me.DataGridCPO.Columns(9).Width = 100

        ' Both widths are later overwritten: column 24 (Badge) gets 120 and then 300 by name, and
        ' column 25 gets 180.
        Me.DataGridCPO.Columns(DataGridCPO.Columns.Count - 2).Width = 50
        Me.DataGridCPO.Columns(DataGridCPO.Columns.Count - 1).Width = 50

        DataGridCPO.Columns(6).HeaderText = "Saldo D Val"
        DataGridCPO.Columns(7).HeaderText = "Saldo A Val"
        DataGridCPO.Columns(8).HeaderText = "Saldo D €"
        DataGridCPO.Columns(9).HeaderText = "Saldo A €"
        DataGridCPO.Columns(12).HeaderText = "Saldo Ong"
        DataGridCPO.Columns(13).HeaderText = "Saldo Ong"

        ' With 26 columns this hides 12 to 21, the Ong balances and the id columns, leaving Comp,
        ' Field, Badge and TitoloBreve visible.
        For i = 12 To DataGridCPO.Columns.Count - 5
            Me.DataGridCPO.Columns(i).Visible = False
        Next

        For i = DataGridCPO.Columns.Count - 3 To DataGridCPO.Columns.Count - 2
            Me.DataGridCPO.Columns(i).Width = 120
        Next


        For i = DataGridCPO.Columns.Count - 1 To DataGridCPO.Columns.Count - 1
            Me.DataGridCPO.Columns(i).Width = 180
        Next


        'Formato  colonne
        For i = 6 To 9
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Me.DataGridCPO.Columns(i).Width = 100
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Columns 12 and 13 were hidden above; formatting and width here do not make them visible
        ' again.
        For i = 12 To 13
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Me.DataGridCPO.Columns(i).Width = 100
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 10 To 11
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Me.DataGridCPO.Columns(i).Visible = False
            Me.DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' Set by name, so this width holds even if the column order changes.
        Me.DataGridCPO.Columns("Badge").Width = 300

        On Error Resume Next

        ' Clears the selection that binding places on the first row.
        Me.DataGridCPO.Rows(0).Selected = False
        ' ridà il segnalibro (riga corrente)
        PosDgvCPO1 = y
        PosStartCPO1 = x

        ' Scrolls back to the saved first row and reselects the saved row; if the reload has fewer
        ' rows, the failing statements are skipped.
        If IsNt(PosDgvCPO1) = False Then

            Me.DataGridCPO.FirstDisplayedScrollingRowIndex = PosStartCPO1
            Me.DataGridCPO.Rows(Me.DataGridCPO.FirstDisplayedScrollingRowIndex).Selected = False

            Me.DataGridCPO.Rows(0).Selected = False
            Me.DataGridCPO.Rows(PosDgvCPO1).Selected = True
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Sets TDareCPO, TAvereCPO and SaldoCPO from the euro sums of ticked rows, and BalanceCPO from
    ''' the euro sums of all rows. It opens and closes rrcd1, the same recordset whose current row
    ''' the balance functions read. Example: ticked rows with 1,000 in and 250 out give 1,000.00,
    ''' 250.00 and 750.00.
    ''' </summary>
    Private Sub CalcolaTotaliCPO()
        On Error Resume Next
        ' The labels are reset first, so an empty table or a failed query leaves them at 0.00.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)

        rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            If IsNt(rrcd1.Fields("dare").Value) = False Then TDareCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
            If IsNt(rrcd1.Fields("avere").Value) = False Then TAvereCPO.Text = FormatNumber(rrcd1.Fields("avere").Value, 2)
            ' The formatted label text plus 0 is converted back to a number before subtracting.
            SaldoCPO.Text = FormatNumber(CDbl(TDareCPO.Text + 0) - CDbl(TAvereCPO.Text + 0), 2)

        End If
        rrcd1.Close()
        '----------balance
        rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            If IsNt(rrcd1.Fields("dare").Value) = False Then BalanceCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
            ' If the deposit sum is null, the balance starts from the 0.00 set at the top and ends
            ' up as minus the withdrawals.
            If IsNt(rrcd1.Fields("avere").Value) = False Then BalanceCPO.Text = FormatNumber(CDbl(BalanceCPO.Text + 0) - rrcd1.Fields("avere").Value, 2)

        End If
        rrcd1.Close()
    End Sub


    ''' <summary>
    ''' Resets the project choice and row counter and empties the scratch table, keeping its
    ''' structure; nothing happens when Errore is set.
    ''' </summary>
    Private Sub Prepara_inserimentoCPO()
        ' Stringa di inserimento
        If Errore Then Exit Sub
        C_Progetto = 0

        DcProgettoL.Text = "Seleziona"

        N_rigaCPO = 0
        EseguiSqlComm("delete from " & NomeTabellaCPO)


        On Error Resume Next
        DcProgettoL.Focus()

    End Sub

End Class
