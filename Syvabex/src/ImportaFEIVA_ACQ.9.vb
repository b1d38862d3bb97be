' Partial form that prepares an imported electronic purchase invoice for entry in the journal. It
' formats the detail grid DataGrid1, loads the per-rate VAT footer into DataGrid3 from FE_Temp
' plus NomePc, and loads the raw invoice table FatturaEl_ plus NomePc into DataGrid5. The Combo4
' handlers set Tipoiva and the DCSezionale handlers set Sezionale_Iva. They must run in that
' order, because DCSezionale_Enter sends focus back to Combo4 while Tipoiva is empty. Once both
' values are set, they fill Data with the next registration date and write both values to every
' row of the temp table. The methods share module-level state: sql, cn, cs2, NomePc and the C_
' fields.
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

#Region "Code generato da Progettazione Windows Form "
#End Region

    'riferito al pagamento

    'variabili private che contengono le varie propverià
    '   riferite ai trattamenti iva al quale faccio riferimento durante
    '   l'imputazione in prima nota
    '***********************************************

    '*****************************************

    Private Sub FormattaDettaglio()
        ' Paired with Resume Next at the handler, each failing statement shows its error text and
        ' execution continues with the next statement, so a missing column does not stop the rest
        ' of the formatting.
        On Error GoTo errori
        With Me.DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next
            ' A loop over the single index 11, so only column 11 is greyed.
            For i = 11 To 11
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightGray
            Next

            ' When IsNt(C_ProgettoR) is True, column 12 is hidden by index and Check1 by name;
            ' otherwise Progetto, Check1 and, if present, BLineD are shown by name.
            If IsNt(C_ProgettoR) = True Then
                DataGrid1.Columns(12).Visible = False
                DataGrid1.Columns("Check1").Visible = False
            Else
                DataGrid1.Columns("Progetto").Visible = True
                DataGrid1.Columns("Check1").Visible = True
                If .Columns("BLineD") IsNot Nothing Then
                    .Columns("BLineD").Visible = True
                End If

            End If

            If .Columns("BLineD") IsNot Nothing Then
                .Columns("BLineD").DefaultCellStyle.BackColor = Color.White
            End If
        End With


        ' The whole grid is made editable first so that columns 0 to 13 can be locked one by one,
        ' leaving BLineD as an editable column.
        DataGrid1.ReadOnly = False
        With Me.DataGrid1
            For i = 0 To 13
                .Columns(i).ReadOnly = True
            Next
            If .Columns("BLineD") IsNot Nothing Then
                .Columns("BLineD").ReadOnly = False
            End If
        End With
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    Public Sub RidimensionaPiede()
        ' Clearing runs under Resume Next so that an empty grid raises nothing; removing the old
        ' columns keeps a reload from stacking columns from the previous load.
        On Error Resume Next
        DataGrid3.Columns.Clear()
        On Error GoTo errori

        ' Builds one footer row per VAT line of the per-PC temp table, adding descriptions for
        ' eligibility, account, project and VAT treatment through left joins, so a line with no
        ' match still appears.
        sql = " SELECT"
        sql = sql & vbCrLf & "  F.ID"
        sql = sql & vbCrLf & "  , F.EsigibilitaIVA"
        sql = sql & vbCrLf & "  , FETD.Descrizione"
        sql = sql & vbCrLf & "  , F.AliquotaIVAT"
        sql = sql & vbCrLf & "  , F.ImponibileImporto"
        sql = sql & vbCrLf & "  , F.Imposta"
        ' For example, ImponibileImporto 100.00 and Imposta 22.00 give Totale 122.00.
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , F.RiferimentoNormativo"
        sql = sql & vbCrLf & "  , P.TitoloBreve as Progetto"

        ' Option10 chooses whether the Check1 text starts with the account code (ContoReport) or
        ' with the account name.
        If Me.Option10.Checked = True Then
            sql = sql & vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql & vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If

        sql = sql & vbCrLf & "  , F.IdProgetto"
        sql = sql & vbCrLf & "  , F.IdConto"
        sql = sql & vbCrLf & "  , F.IdContoIva"
        sql = sql & vbCrLf & "  , F.IdTraiva"
        sql = sql & vbCrLf & "  , IT.Descrizione AS DesIva"
        sql = sql & vbCrLf & "  FROM FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & "  Left Join FE_EsigIva FETD ON FETD.Codice = F.EsigibilitaIVA"
        sql = sql & vbCrLf & "  Left Join Conti C ON C.IdConto = F.IdConto"
        sql = sql & vbCrLf & "  Left Join PROGETTI P ON P.Id = F.IdProgettoRendiconto"
        sql = sql & vbCrLf & "  Left Join IvaTrattamento IT ON F.IdTraiva = IT.IdAutoNumber"
        sql = sql & vbCrLf & "  WHERE "
        ' Lines whose taxable amount plus tax is zero are left out, for example 0 plus 0, or 100
        ' plus -100.
        sql = sql & vbCrLf & "  not (F.ImponibileImporto+F.Imposta) =0"

        sql = sql & vbCrLf & "  ORDER BY F.ID"
        Apri_Cs2()
        Dim Dt As New DataTable()
        ' cs2 is opened by Apri_Cs2 and closed once the DataTable has been loaded; the grid then
        ' works only on the in-memory table.
        Command03 = cs2.CreateCommand()
        Command03.CommandText = sql
        Dt.Clear()
        Dt.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGrid3.InitializeLifetimeService()
        Dim Mybind As New BindingSource(Dt, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = Mybind


        If Not (DataGrid3.DataSource Is Nothing) Then
            For Each column As DataGridViewColumn In DataGrid3.Columns
                ' Each header cell is wrapped in an auto-filter header cell and each column gets a
                ' 10.2-pixel font.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid3.RowTemplate.Height = 19

        cs2.Close()
        DataGrid3.Refresh()
        ' FormattaPiede runs on the columns bound from the query, before AddComboConti is called.
        FormattaPiede()


        ' When IsNt(C_ProgettoR) is True, C_ProgettoR holds the fixed value 10000001 only for the
        ' AddComboConti call and is restored from Z afterwards, so later checks see the original
        ' value.
        If IsNt(C_ProgettoR) = False Then
            AddComboConti()
        Else
            Dim Z As Double
            Z = C_ProgettoR
            C_ProgettoR = 10000001

            AddComboConti()
            C_ProgettoR = Z
        End If

        ' Column indexes follow the SELECT order: 0 ID, 1 EsigibilitaIVA, 2 eligibility
        ' description, 3 rate, 4 taxable, 5 tax, 6 Totale, 7 RiferimentoNormativo, 8 Progetto, 9
        ' Check1, then the Id columns and DesIva.
        On Error Resume Next
        DataGrid3.Columns(0).Visible = False
        DataGrid3.Columns(1).Width = 35
        DataGrid3.Columns(2).Width = 130
        DataGrid3.Columns(3).Width = 50
        DataGrid3.Columns(4).Width = 90
        DataGrid3.Columns(5).Width = 90
        DataGrid3.Columns(6).Width = 90
        DataGrid3.Columns(7).Width = 150 'RifNormativo
        If IsNt(C_ProgettoR) = False Then
            DataGrid3.Columns(8).Visible = True
            DataGrid3.Columns(8).Width = 120
        Else
            DataGrid3.Columns(8).Visible = False
        End If
        DataGrid3.Columns(9).Visible = False
        On Error Resume Next
        With Me.DataGrid3
            ' Hides every column from index 10 on, which also covers added combo columns, then
            ' shows BLine, CBadge and CBTraiva again by name; under Resume Next a missing name is
            ' skipped.
            For i = 10 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next
            .Columns("BLine").Visible = True
            .Columns("CBadge").Visible = True

            .Columns("CBTraiva").Visible = True

        End With

        DataGrid3.Columns(1).HeaderText = "Esigib.à Iva"
        DataGrid3.Columns(2).HeaderText = "Esigibilità Iva"
        DataGrid3.Columns(4).HeaderText = "Imponibile"
        DataGrid3.Columns(5).HeaderText = "I.v.a."
        DataGrid3.Columns(6).HeaderText = "Importo Debito"

        ' The amount columns use group separators and two decimals in the current culture; for
        ' example, 1234.5 is shown as 1,234.50 or 1.234,50.
        For i = 4 To 6
            DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"

            DataGrid3.Columns(i).Width = 90
            DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DataGrid3.Columns(8).HeaderText = "Progetto"

        DataGrid3.Columns(9).HeaderText = "Budget Line"
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Colours every footer column light yellow, with Totale (index 6, then by name) in grey and
    ''' BLine and CBTraiva in white. It then locks every column and unlocks BLine and CBTraiva if
    ''' they exist.
    ''' </summary>
    Private Sub FormattaPiede()
        'Formatta Piede di fattura
        On Error Resume Next
        With Me.DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next
            ' A loop over the single index 6, which is Totale in the footer query.
            For i = 6 To 6
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightGray
            Next
            .Columns("ImponibileImporto").DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            .Columns("Imposta").DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            .Columns("Totale").DefaultCellStyle.BackColor = System.Drawing.Color.LightGray

            If DataGrid3.Columns("BLine") IsNot Nothing Then
                .Columns("BLine").DefaultCellStyle.BackColor = Color.White
            End If
            If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
                .Columns("CBTraiva").DefaultCellStyle.BackColor = Color.White
            End If

        End With

        ' The grid is made editable so that only the columns left unlocked below can be changed.
        DataGrid3.ReadOnly = False
        With Me.DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next


            If DataGrid3.Columns("BLine") IsNot Nothing Then
                .Columns("BLine").ReadOnly = False
            End If

            If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
                .Columns("CBTraiva").ReadOnly = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads every column of the per-PC FatturaEl table into DataGrid5 in ID order, using the same
    ''' auto-filter headers and row height as the footer grid.
    ''' </summary>
    Public Sub RidimensionaXML()
        On Error GoTo errori
        sql = " Select *"
        sql = sql & vbCrLf & " FROM FatturaEl_" & NomePc & " As F"
        sql = sql & vbCrLf & " ORDER BY ID"
        Apri_Cs2()
        Dim Dt As New DataTable()
        Command05 = cs2.CreateCommand()
        Command05.CommandText = sql
        Dt.Clear()
        Dt.Load(Command05.ExecuteReader)
        Command05.Dispose()
        DataGrid5.InitializeLifetimeService()
        Dim Mybind As New BindingSource(Dt, Nothing)
        DataGrid5.ReadOnly = False
        DataGrid5.DataSource = Mybind
        If Not (DataGrid5.DataSource Is Nothing) Then
            For Each column As DataGridViewColumn In DataGrid5.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid5.RowTemplate.Height = 19

        cs2.Close()

        DataGrid5.Refresh()
        FormattaXML()
        ' Hiding column 0 and widening column 1 to 1000 are attempted silently, so a table with
        ' fewer columns does not show an error.
        On Error Resume Next
        DataGrid5.Columns(0).Visible = False
        DataGrid5.Columns(1).Width = 1000
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Marks every column of DataGrid5 light yellow and read-only, so the grid is for viewing only.
    ''' </summary>
    Private Sub FormattaXML()
        On Error Resume Next
        With Me.DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next


        End With

        DataGrid5.ReadOnly = False
        With Me.DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        ' Only a non-empty text shorter than three characters, such as A, AR or VD, is taken as
        ' the VAT type; any longer text leaves Tipoiva unchanged.
        If IsNt(Combo4.Text) = False And Len(Combo4.Text) < 3 Then
            Tipoiva = Trim(Combo4.Text)

            ' DCSezionale is enabled here, so choosing from the list is what unlocks the register
            ' selection.
            DCSezionale.Enabled = True
            DCSezionale.Focus()
        End If
    End Sub

    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
        On Error Resume Next
        With Combo4
            ' Selects the whole text on entry so that typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        ' Enter (13) or Tab (9) is swallowed and applies the same check as a list selection, but
        ' it only moves focus and does not enable DCSezionale.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(Combo4.Text) = False And Len(Combo4.Text) < 3 Then
                Tipoiva = Trim(Combo4.Text)
                DCSezionale.Focus()
            End If
        End If
    End Sub
    Private Sub DCSezionale_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSezionale.SelectionChangeCommitted
        ' Nothing is done when no item is committed, so Sezionale_Iva keeps its earlier value.
        If DCSezionale.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Sezionale_Iva = DCSezionale.SelectedValue
        DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)

        If IsNt(Sezionale_Iva) = False Then
            CaricaDataReg()
            ' A registration date earlier than C_DataDef moves to the first day of the next month;
            ' for example, C_DataDef 15 March gives 1 April, and December rolls to January of the
            ' next year through DateSerial.
            If CDate(Data.Text) < C_DataDef Then Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
            '-----------------------------------------
            If IsNt(Sezionale_Iva) = False And IsNt(Tipoiva) = False Then
                ' From here, failed updates are ignored. Both UPDATEs have no WHERE, so every row
                ' of the temp table gets the register and the type; the register id is written
                ' unquoted as a number, and quotes in Tipoiva are doubled.
                On Error Resume Next
                sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva
                cn.Execute(sql)
                sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva ='" & Replace(Tipoiva, "'", "''") & "'"
                cn.Execute(sql)
            End If
            '------------------------------------------
            DCProgetti.Focus()
        End If
    End Sub

    Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter
        ' Enforces the entry order: without a VAT type, focus goes back to Combo4.
        If IsNt(Tipoiva) = True Then
            Combo4.Focus()
            Exit Sub
        End If
        With DCSezionale
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress

        ' On Enter or Tab the stored Sezionale_Iva is used rather than the item now shown. Its
        ' display text is reloaded as the first two characters of the id plus the description, and
        ' then the same date and update steps as a committed selection run.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(Sezionale_Iva) = False Then
                DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)
                CaricaDataReg()
                If CDate(Data.Text) < C_DataDef Then Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
                '-----------------------------------------
                If IsNt(Sezionale_Iva) = False And IsNt(Tipoiva) = False Then
                    On Error Resume Next
                    sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva
                    cn.Execute(sql)
                    sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva ='" & Replace(Tipoiva, "'", "''") & "'"
                    cn.Execute(sql)
                End If

                '------------------------------------------
                DCProgetti.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills Data and Data_definitiva from the register's last dates. For A or AR it compares
    ''' UltimaDataAcquisti with UltimaDataAcquistir; for V, VR or VD it compares the two sales
    ''' dates. Any other type leaves Data unchanged.
    ''' </summary>
    Private Sub CaricaDataReg()
        TblInput = " select UltimaDataAcquisti,UltimaDataAcquistir, UltimaDatavendite, UltimaDatavenditer from ivasezionale where id = " & Sezionale_Iva

        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        If Not rrcd0.EOF Then
            If Tipoiva = "A" Or Tipoiva = "AR" Then
                ' If the first date is later it is used as it is; otherwise the day after the
                ' second is used. For example, 10 May against 12 May gives 13 May, and 31 May plus
                ' one day rolls to 1 June.
                If CDate(rrcd0.Fields("UltimaDataAcquisti").Value) > CDate(rrcd0.Fields("UltimaDataAcquistir").Value) Then
                    Data.Text = rrcd0.Fields("UltimaDataAcquisti").Value
                    Data_definitiva = CDate(Data.Text)
                Else
                    Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), Month(rrcd0.Fields("UltimaDataAcquistir").Value), Day(rrcd0.Fields("UltimaDataAcquistir").Value) + 1)
                    Data_definitiva = CDate(Data.Text)
                End If
            ElseIf Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then
                If CDate(rrcd0.Fields("UltimaDatavendite").Value) > CDate(rrcd0.Fields("UltimaDatavenditer").Value) Then
                    Data.Text = rrcd0.Fields("UltimaDatavendite").Value
                    Data_definitiva = CDate(Data.Text)
                Else
                    Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), Month(rrcd0.Fields("UltimaDatavenditer").Value), Day(rrcd0.Fields("UltimaDatavenditer").Value) + 1)
                    Data_definitiva = CDate(Data.Text)
                End If
            End If
        End If
        Finally
            ' rrcd0 is a shared recordset, so it is closed in Finally even when a conversion
            ' fails, letting the next call open it again.
            rrcd0.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns idconto from ivaTabellaContiUtili: row 1 for A or AR, row 2 for V, VR or VD. Any
    ''' other type adds no filter, so the first row returned is used.
    ''' </summary>
    Private Function IdContoiva() As Double

        IdContoiva = 0
        Dim rs0 As New ADODB.Recordset
        Dim rr0 As ADODB.Recordset = rs0
        TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"

        If Tipoiva = "A" Or Tipoiva = "AR" Then TblInput = TblInput & " where id = 1"
        If Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then TblInput = TblInput & " where id = 2"

        rr0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        IdContoiva = rr0.Fields("idconto").Value
        rr0.Close()
        rr0 = Nothing
    End Function

    Private Sub VisualizzaTrattamentoIva()
        'Visualizza il trattamentoIva collegato alla registrazione
        '---------------------------------------------------------
        On Error Resume Next
        ' With no treatment in C_Traiva, the C_ treatment fields keep their current values.
        If IsNt(C_Traiva) = True Then Exit Sub
        Dim C_Tipo As Double
        sql = "SELECT IdAutoNumber, Descrizione, Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        sql = sql & vbCrLf & " From IvaTrattamento"
        sql = sql & vbCrLf & " WHERE idAutonumber = " & C_Traiva


        Dim rs0 As New ADODB.Recordset
        Dim rr0 As ADODB.Recordset = rs0

        rr0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When no treatment matches, C_QuotaDeduzione, C_Deduci, C_Aliq and C_Articolo are left as
        ' they were.
        If rr0.EOF = False Then

            C_Tipo = rr0.Fields("Tipo").Value
            C_QuotaDeduzione = rr0.Fields("QuotaDetrazione").Value
            C_Deduci = rr0.Fields("DetrazioneIva").Value
            C_Aliq = rr0.Fields("Aliquota").Value
            C_Articolo = rr0.Fields("Articolo").Value

        End If
        rr0.Close()
        rr0 = Nothing

    End Sub
    Private Sub CaricaCondiPagamento()
        On Error Resume Next
        sql = "SELECT CondizioniPagamento.IDPagamento, CondizioniPagamento.Descrizione"
        sql = sql & vbCrLf & " FROM  CondizioniPagamento "
        sql = sql & vbCrLf & " order by CondizioniPagamento.Descrizione"


        ' Fills the payment-terms list sorted by description and shows the text for the current
        ' C_Pagamento.
        CaricaCB(DataPagamto, sql, "Descrizione", "IdPagamento")
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

        ' Like "*V*" matches V, VR and VD. Sales types list the registry types that have a linked
        ' account in mastro 3; all other types use mastro 2.
        If Tipoiva Like "*V*" Then
            sql = "SELECT IdTipoAnagrafica,tipoanagrafe from tipoanagrafica "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & "       Exists ( SELECT IdTipoAnagrafica   "
            sql = sql & vbCrLf & "                      FROM tipoanagrafica T  "
            sql = sql & vbCrLf & "                      INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "                      WHERE (CO.IdMastro = 3) AND T.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & " order by tipoanagrafe"

            CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        Else
            sql = "SELECT IdTipoAnagrafica,tipoanagrafe from tipoanagrafica "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & "       Exists ( SELECT IdTipoAnagrafica   "
            sql = sql & vbCrLf & "                      FROM tipoanagrafica T  "
            sql = sql & vbCrLf & "                      INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & "                      WHERE (CO.IdMastro = 2) AND T.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & " order by tipoanagrafe"

            CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        End If


    End Sub


End Class
