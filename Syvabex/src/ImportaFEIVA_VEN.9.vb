' Holds the grid and entry logic for invoice rows loaded from per-machine tables whose names end
' in NomePc. RidimensionaPiede fills DataGrid3 from FE_Temp joined to lookup tables, and
' RidimensionaXML fills DataGrid5 from FatturaEl_. Each hands off to a Formatta routine that
' colours the columns and leaves only a few lookup columns editable. The VAT entry runs in a fixed
' order: Tipoiva comes from Combo4, then the sezionale from DCSezionale, then focus moves to
' DCProgetti. Choosing a sezionale derives the registration date and writes SezIva and Tipoiva
' into every FE_Temp row. The procedures share the form-level sql, TblInput, Tipoiva,
' Sezionale_Iva and C_ProgettoR values and the cn and cs2 connections.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Styles DataGrid1 with a yellow background, a grey column 11, and project columns shown or
    ''' hidden by C_ProgettoR. Every fixed column becomes read-only and only BLineD stays editable.
    ''' </summary>
    Private Sub FormattaDettaglio()
        ' Every failing statement shows its error text and execution resumes at the next line, so
        ' a missing column index costs one message box but not the rest of the layout.
        On Error GoTo Errore

        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns.Item(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i

            For i = 11 To 11
                .Columns.Item(i).DefaultCellStyle.BackColor = Color.LightGray
            Next i
            ' When IsNothing.IsNt(C_ProgettoR) is true, the project columns are hidden. Otherwise
            ' Progetto, Check1 and BLineD, if present, are shown.
            If IsNothing.IsNt(C_ProgettoR) Then
                DataGrid1.Columns.Item(12).Visible = False
                DataGrid1.Columns.Item("Check1").Visible = False
            Else
                DataGrid1.Columns.Item("Progetto").Visible = True
                DataGrid1.Columns.Item("Check1").Visible = True
                ' Columns.Item with a name returns Nothing for an absent column, so this test
                ' keeps a grid without BLineD from raising an error here.
                If .Columns.Item("BLineD") Is Nothing Then
                Else
                    .Columns.Item("BLineD").Visible = True
                End If
            End If
            If .Columns.Item("BLineD") Is Nothing Then
            Else
                .Columns.Item("BLineD").DefaultCellStyle.BackColor = Color.White
            End If
        End With
        ' The grid-level flag must be False first: a read-only DataGridView overrides the column
        ' flags, and BLineD could not be made editable.
        DataGrid1.ReadOnly = False
        With DataGrid1
            ' Fixes columns 0 to 13 as read-only. A grid with fewer than 14 columns raises one
            ' handled error per missing index.
            For i = 0 To 13
                .Columns.Item(i).ReadOnly = True
            Next i
            If .Columns.Item("BLineD") Is Nothing Then
            Else
                .Columns.Item("BLineD").ReadOnly = False
            End If
        End With
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Sub RidimensionaPiede()
        ' Errors are ignored only for clearing the old columns, so the rebuilt grid starts with no
        ' earlier layout. After that, the handler below reports errors.
        On Error Resume Next
        DataGrid3.Columns.Clear()
        On Error GoTo Errore

        sql = " SELECT"
        sql = sql + vbCrLf + "  F.ID"
        sql = sql + vbCrLf + "  , F.EsigibilitaIVA"
        sql = sql + vbCrLf + "  , FETD.Descrizione"
        sql = sql + vbCrLf + "  , F.AliquotaIVAT"
        sql = sql + vbCrLf + "  , F.ImponibileImporto"
        sql = sql + vbCrLf + "  , F.Imposta"
        sql = sql + vbCrLf + "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql + vbCrLf + "  , F.RiferimentoNormativo"
        sql = sql + vbCrLf + "  , P.TitoloBreve as Progetto"
        ' Option10 decides the word order of the Check1 label, with ContoReport first when checked
        ' and NomeConto first otherwise.
        If Option10.Checked Then
            sql = sql + vbCrLf + "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql + vbCrLf + "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If
        sql = sql + vbCrLf + "  , F.IdProgetto"
        sql = sql + vbCrLf + "  , F.IdConto"
        sql = sql + vbCrLf + "  , F.IdContoIva"
        sql = sql + vbCrLf + "  , F.IdTraiva"
        sql = sql + vbCrLf + "  , IT.Descrizione AS DesIva"
        sql = sql + vbCrLf + "  FROM FE_Temp" + NomePc + " AS F"
        sql = sql + vbCrLf + "  Left Join FE_EsigIva FETD ON FETD.Codice = F.EsigibilitaIVA"
        sql = sql + vbCrLf + "  Left Join Conti C ON C.IdConto = F.IdConto"
        sql = sql + vbCrLf + "  Left Join PROGETTI P ON P.Id = F.IdProgettoRendiconto"
        sql = sql + vbCrLf + "  Left Join IvaTrattamento IT ON F.IdTraiva = IT.IdAutoNumber"
        sql = sql + vbCrLf + "  WHERE "
        ' Drops rows whose taxable amount plus tax is zero. For example, 100.00 plus -100.00 is
        ' left out, while 100.00 plus 0 stays.
        sql = sql + vbCrLf + "  not (F.ImponibileImporto+F.Imposta) =0"
        sql = sql + vbCrLf + "  ORDER BY F.ID"

        Apri_Cs2()

        Dim Tabella_input As DataTable = New DataTable
        Command03 = cs2.CreateCommand()
        Command03.CommandText = sql

        Tabella_input.Clear()
        Tabella_input.Load(Command03.ExecuteReader())
        Command03.Dispose()
        Me.DataGrid3.InitializeLifetimeService()
        Dim BS1 As New BindingSource(Tabella_input, Nothing)
        DataGrid3.ReadOnly = False
        Me.DataGrid3.DataSource = BS1
        If DataGrid3.DataSource Is Nothing Then
        Else
            Dim enumerator12 As IEnumerator

            enumerator12 = DataGrid3.Columns.GetEnumerator
            Do While enumerator12.MoveNext
                Dim column12 As System.Windows.Forms.DataGridViewColumn = CType(enumerator12.Current, System.Windows.Forms.DataGridViewColumn)

                ' Each column gets an auto-filter header that wraps its original header cell, plus
                ' a fixed 10.2-pixel font.
                column12.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column12.HeaderCell)
                column12.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Loop
            If TypeOf enumerator12 Is IDisposable Then
                TryCast(enumerator12, IDisposable).Dispose()
            End If


        End If
        DataGrid3.RowTemplate.Height = 19
        ' The DataTable already holds all rows, so cs2 can be closed before the grid is formatted.
        cs2.Close()

        DataGrid3.Refresh()

        ' FormattaPiede runs before AddComboConti, so it styles only the columns that exist at
        ' this moment.
        FormattaPiede()

        ' When IsNot(C_ProgettoR) is true, AddComboConti sees 10000000.0001 for the call and the
        ' saved value is put back afterwards. If AddComboConti raises an error, Resume Next in the
        ' handler still reaches the restore line.
        If Not IsNothing.IsNt(C_ProgettoR) Then
            AddComboConti()
        Else
            Dim test As Double
            test = C_ProgettoR
            C_ProgettoR = 10000000.0001
            AddComboConti()
            C_ProgettoR = test
        End If

        ' Layout errors are ignored from here on. The indices follow the SELECT list: 0 ID, 1
        ' EsigibilitaIVA, 2 Descrizione, 3 AliquotaIVAT, 4 ImponibileImporto, 5 Imposta, 6 Totale,
        ' 7 RiferimentoNormativo, 8 Progetto, 9 Check1.
        On Error Resume Next
        DataGrid3.Columns.Item(0).Visible = False
        DataGrid3.Columns.Item(1).Width = 35
        DataGrid3.Columns.Item(2).Width = 130
        DataGrid3.Columns.Item(3).Width = 50
        DataGrid3.Columns.Item(4).Width = 90
        DataGrid3.Columns.Item(5).Width = 90
        DataGrid3.Columns.Item(6).Width = 90
        DataGrid3.Columns.Item(7).Width = 150
        If Not IsNothing.IsNt(C_ProgettoR) Then
            DataGrid3.Columns.Item(8).Visible = True
            DataGrid3.Columns.Item(8).Width = 120
        Else
            DataGrid3.Columns.Item(8).Visible = False
        End If
        DataGrid3.Columns.Item(9).Visible = False
        On Error Resume Next

        With DataGrid3
            ' Hides the ID columns from IdProgetto onward and any column added after them. The
            ' next three lines then show BLine, CBadge and CBTraiva again.
            For i = 10 To .ColumnCount - 1
                .Columns.Item(i).Visible = False
            Next i
            .Columns.Item("BLine").Visible = True
            .Columns.Item("CBadge").Visible = True
            .Columns.Item("CBTraiva").Visible = True
        End With
        DataGrid3.Columns.Item(1).HeaderText = "Esigib.à Iva"
        DataGrid3.Columns.Item(2).HeaderText = "Esigibilità Iva"
        DataGrid3.Columns.Item(4).HeaderText = "Imponibile"
        DataGrid3.Columns.Item(5).HeaderText = "I.v.a."
        DataGrid3.Columns.Item(6).HeaderText = "Importo Debito"
        ' Amount columns show thousands grouping and two decimals, right-aligned. For example,
        ' 1234.5 displays as 1,234.50 under a culture that uses comma grouping.
        For i = 4 To 6
            DataGrid3.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid3.Columns.Item(i).Width = 90
            DataGrid3.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid3.Columns.Item(8).HeaderText = "Progetto"
        DataGrid3.Columns.Item(9).HeaderText = "Budget Line"
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Colours DataGrid3 yellow with a grey total, makes every column read-only, and reopens only
    ''' BLine and CBTraiva for editing. Missing columns are skipped by Resume Next.
    ''' </summary>
    Private Sub FormattaPiede()
        On Error Resume Next

        With DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns.Item(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            ' Index 6 is Totale in the RidimensionaPiede query, and the name-based line below sets
            ' it grey again.
            For i = 6 To 6
                .Columns.Item(i).DefaultCellStyle.BackColor = Color.LightGray
            Next i
            .Columns.Item("ImponibileImporto").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns.Item("Imposta").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns.Item("Totale").DefaultCellStyle.BackColor = Color.LightGray
            If DataGrid3.Columns.Item("BLine") Is Nothing Then
            Else
                .Columns.Item("BLine").DefaultCellStyle.BackColor = Color.White
            End If
            If DataGrid3.Columns.Item("CBTraiva") Is Nothing Then
            Else
                .Columns.Item("CBTraiva").DefaultCellStyle.BackColor = Color.White
            End If

        End With
        ' The grid-level flag is cleared before the column loop for the same reason as in
        ' FormattaDettaglio.
        DataGrid3.ReadOnly = False
        With DataGrid3

            For i = 0 To .ColumnCount - 1
                .Columns.Item(i).ReadOnly = True
            Next i

            If DataGrid3.Columns.Item("BLine") Is Nothing Then
            Else
                .Columns.Item("BLine").ReadOnly = False
            End If
            If DataGrid3.Columns.Item("CBTraiva") Is Nothing Then
            Else
                .Columns.Item("CBTraiva").ReadOnly = False
            End If

        End With
    End Sub
    ''' <summary>
    ''' Loads every row of the per-machine FatturaEl_ table into DataGrid5, ordered by ID, with the
    ''' same filter headers and font as DataGrid3. Then it formats the grid as fully read-only.
    ''' </summary>
    Sub RidimensionaXML()
        On Error GoTo Errore
        sql = " Select *"
        sql = sql + vbCrLf + " FROM FatturaEl_" + NomePc + " As F"
        sql = sql + vbCrLf + " ORDER BY ID"

        Apri_Cs2()

        Dim Tabella_input As DataTable = New DataTable
        Command05 = cs2.CreateCommand()
        Command05.CommandText = sql

        Tabella_input.Clear()
        Tabella_input.Load(Command05.ExecuteReader())
        Command05.Dispose()
        Me.DataGrid5.InitializeLifetimeService()
        Dim BS1 As New BindingSource(Tabella_input, Nothing)
        DataGrid5.ReadOnly = False
        Me.DataGrid5.DataSource = BS1
        If DataGrid5.DataSource Is Nothing Then
        Else
            Dim enumerator12 As IEnumerator

            enumerator12 = DataGrid5.Columns.GetEnumerator
            Do While enumerator12.MoveNext
                Dim column12 As System.Windows.Forms.DataGridViewColumn = CType(enumerator12.Current, System.Windows.Forms.DataGridViewColumn)

                column12.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column12.HeaderCell)
                column12.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Loop
            If TypeOf enumerator12 Is IDisposable Then
                TryCast(enumerator12, IDisposable).Dispose()
            End If


        End If
        DataGrid5.RowTemplate.Height = 19
        cs2.Close()

        DataGrid5.Refresh()

        FormattaXML()
        On Error Resume Next
        DataGrid5.Columns.Item(0).Visible = False
        ' Hides the ID column and widens column 1 to 1000 pixels so its long text stays readable.
        ' Errors are ignored if the table has fewer columns.
        DataGrid5.Columns.Item(1).Width = 1000
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Paints every DataGrid5 column yellow and locks each one, since this grid is for display
    ''' only.
    ''' </summary>
    Private Sub FormattaXML()
        On Error Resume Next
        With DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns.Item(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
        End With
        DataGrid5.ReadOnly = False
        With DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns.Item(i).ReadOnly = True
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Only an entry that passes IsNothing.IsNt and is at most two characters long is taken as
    ''' Tipoiva, such as the V, VR or VD codes tested elsewhere. Only then is the sezionale combo
    ''' unlocked and focused.
    ''' </summary>
    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            Tipoiva = Trim(Combo4.Text)
            DCSezionale.Enabled = True
            DCSezionale.Focus()
        End If

    End Sub
    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
        On Error Resume Next
        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) and Tab (9) are swallowed so they don't beep or move focus on their own. With a
    ''' valid code, focus moves to DCSezionale, but unlike a selection change this path does not
    ''' enable it.
    ''' </summary>
    Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
                Tipoiva = Trim(Combo4.Text)
                DCSezionale.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the chosen sezionale, then derives the registration date and stamps the sezionale and
    ''' type on every FE_Temp row before moving to the project combo.
    ''' </summary>
    Private Sub DCSezionale_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSezionale.SelectionChangeCommitted
        If DCSezionale.SelectedValue Is Nothing Then Exit Sub
        Sezionale_Iva = DCSezionale.SelectedValue
        DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)
        If Not IsNothing.IsNt(Sezionale_Iva) Then
            CaricaDataReg()
            ' A derived date earlier than C_DataDef is moved to the first day of the month after
            ' it. For example, 15 March becomes 1 April, and DateSerial turns 15 December into 1
            ' January of the next year.
            If CDate(Data.Text) < C_DataDef Then Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
            If Not IsNothing.IsNt(Sezionale_Iva) And Not IsNothing.IsNt(Tipoiva) Then
                ' Errors are ignored from here to the end of the procedure, including the
                ' DCProgetti focus call.
                On Error Resume Next
                ' The UPDATE has no WHERE clause, so every row in this machine's FE_Temp table
                ' gets the same SezIva and Tipoiva. Single quotes in Tipoiva are doubled to stay
                ' inside the SQL literal.
                sql = "UPDATE FE_Temp" + NomePc + " set SezIva =" + CStr(Sezionale_Iva)
                cn.Execute(sql)
                sql = "UPDATE FE_Temp" + NomePc + " set Tipoiva ='" + Replace(Tipoiva, "'", "''") + "'"
                cn.Execute(sql)

            End If
            DCProgetti.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Entering the sezionale combo before a VAT type is set sends focus back to Combo4, so the
    ''' entry order cannot be skipped.
    ''' </summary>
    Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter
        If IsNothing.IsNt(Tipoiva) Then
            Combo4.Focus()
            Exit Sub
        End If
        With DCSezionale
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab this acts only if a sezionale was already committed, and then repeats the
    ''' commit path.
    ''' </summary>
    Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(Sezionale_Iva) Then
                ' Rebuilds the display text as the first two characters of the sezionale id, a
                ' space, and its description.
                DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)
                CaricaDataReg()
                If CDate(Data.Text) < C_DataDef Then Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
                If Not IsNothing.IsNt(Sezionale_Iva) And Not IsNothing.IsNt(Tipoiva) Then
                    On Error Resume Next
                    sql = "UPDATE FE_Temp" + NomePc + " set SezIva =" + CStr(Sezionale_Iva)
                    cn.Execute(sql)
                    sql = "UPDATE FE_Temp" + NomePc + " set Tipoiva ='" + Replace(Tipoiva, "'", "''") + "'"
                    cn.Execute(sql)
                End If
                DCProgetti.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets Data and Data_definitiva from the last registration dates stored on the chosen
    ''' sezionale. V, VR and VD types read the sales dates and all other types read the purchase
    ''' dates. An unknown id leaves both values unchanged.
    ''' </summary>
    Private Sub CaricaDataReg()
        TblInput = " select UltimaDataAcquisti,UltimaDataAcquistir, UltimaDatavendite, UltimaDatavenditer from ivasezionale where id = " + CStr(Sezionale_Iva)
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        If rrcd0.EOF = False Then
            If Not (Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD") Then
                ' If the plain date is strictly later, it is used as is. Otherwise, including when
                ' the two dates are equal, the day after the R date is used.
                If CDate(rrcd0.Fields.Item("UltimaDataAcquisti").Value) > CDate(rrcd0.Fields.Item("UltimaDataAcquistir").Value) Then
                    Data.Text = CStr(rrcd0.Fields.Item("UltimaDataAcquisti").Value)
                    Data_definitiva = CDate(Data.Text)
                Else
                    ' DateSerial rolls a day past the month end into the next month. For example,
                    ' 31 January plus one day gives 1 February.
                    Data.Text = DateSerial(Year(CDate(rrcd0.Fields.Item("UltimaDataAcquistir").Value)), Month(CDate(rrcd0.Fields.Item("UltimaDataAcquistir").Value)), Day(CDate(rrcd0.Fields.Item("UltimaDataAcquistir").Value)) + 1)
                    Data_definitiva = CDate(Data.Text)
                End If
            ElseIf Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then
                If CDate(rrcd0.Fields.Item("UltimaDatavendite").Value) > CDate(rrcd0.Fields.Item("UltimaDatavenditer").Value) Then
                    Data.Text = CStr(rrcd0.Fields.Item("UltimaDatavendite").Value)
                    Data_definitiva = CDate(Data.Text)
                Else
                    Data.Text = DateSerial(Year(CDate(rrcd0.Fields.Item("UltimaDatavenditer").Value)), Month(CDate(rrcd0.Fields.Item("UltimaDatavenditer").Value)), Day(CDate(rrcd0.Fields.Item("UltimaDatavenditer").Value)) + 1)
                    Data_definitiva = CDate(Data.Text)
                End If
            End If
        End If
        Finally
            ' rrcd0 is a shared recordset, so it is closed even when a conversion fails and can be
            ' opened again on the next call.
            rrcd0.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads idconto from ivaTabellaContiUtili. Sales types read the row with id 2, and other types
    ''' use whichever row the unfiltered query returns first.
    ''' </summary>
    Private Function IdContoiva() As Double
        Dim idx As Double = 0
        Dim Rs As New ADODB.Recordset
        With Rs
            TblInput = "SELECT idconto, idconto1 FROM ivaTabellaContiUtili"
            If Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then
                TblInput = TblInput + " where id = 2"
            End If
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            idx = .Fields.Item("idconto").Value
            .Close()
        End With
        Rs = Nothing
        Return idx
    End Function

    ''' <summary>
    ''' Copies the deduction share, deduction flag, rate and article of VAT treatment C_Traiva into
    ''' the C_ globals. If the treatment is absent or no row is found, the globals are left
    ''' unchanged.
    ''' </summary>
    Private Sub VisualizzaTrattamentoIva()
        On Error Resume Next
        If IsNothing.IsNt(C_Traiva) Then Exit Sub
        sql = "SELECT IdAutoNumber, Descrizione, Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        sql = sql + vbCrLf + "From IvaTrattamento"
        sql = sql + vbCrLf + " WHERE idAutonumber = " + CStr(C_Traiva)
        Dim Rs As New ADODB.Recordset
        Dim Tipo As Double
        With Rs
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Tipo = .Fields.Item("Tipo").Value
                C_QuotaDeduzione = .Fields.Item("QuotaDetrazione").Value
                C_Deduci = .Fields.Item("DetrazioneIva").Value
                C_Aliq = .Fields.Item("Aliquota").Value
                C_Articolo = .Fields.Item("Articolo").Value
            End If
            .Close()
        End With
        Rs = Nothing
    End Sub
    ''' <summary>
    ''' Fills the payment-conditions combo and selects the text for C_Pagamento. Then it fills the
    ''' anagraphic-type combo with only the types whose linked account belongs to a mastro chosen by
    ''' Tipoiva.
    ''' </summary>
    Private Sub CaricaCondiPagamento()
        On Error Resume Next
        sql = "SELECT CondizioniPagamento.IDPagamento, CondizioniPagamento.Descrizione"
        sql = sql + vbCrLf + " FROM  CondizioniPagamento "
        sql = sql + vbCrLf + " order by CondizioniPagamento.Descrizione"
        CaricaCB(DataPagamto, sql, "Descrizione", "IdPagamento")
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
        ' Like "*V*" matches any Tipoiva containing V, so V, VR and VD all take IdMastro 3 and
        ' every other code takes IdMastro 2.
        If Tipoiva Like "*V*" Then
            sql = "SELECT IdTipoAnagrafica,tipoanagrafe from tipoanagrafica "
            sql = sql + vbCrLf + " Where "
            sql = sql + vbCrLf + "       Exists ( SELECT IdTipoAnagrafica   "
            sql = sql + vbCrLf + "                      FROM tipoanagrafica T  "
            sql = sql + vbCrLf + "                      INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            ' The correlated EXISTS keeps a tipoanagrafica row only when its own IDConto joins to
            ' an account in the required mastro.
            sql = sql + vbCrLf + "                      WHERE (CO.IdMastro = 3) AND T.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
            sql = sql + vbCrLf + "               )"
            sql = sql + vbCrLf + " order by tipoanagrafe"
            CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        Else
            sql = "SELECT IdTipoAnagrafica,tipoanagrafe from tipoanagrafica "
            sql = sql + vbCrLf + " Where "
            sql = sql + vbCrLf + "       Exists ( SELECT IdTipoAnagrafica   "
            sql = sql + vbCrLf + "                      FROM tipoanagrafica T  "
            sql = sql + vbCrLf + "                      INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql + vbCrLf + "                      WHERE (CO.IdMastro = 2) AND T.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
            sql = sql + vbCrLf + "               )"
            sql = sql + vbCrLf + " order by tipoanagrafe"
            CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        End If
    End Sub
End Class
