' Drives the printing of the IVA registers. Leaving the sezionale control proposes the next month
' or quarter, and its year, from the sezionale's last definitive date. Ridimensiona loads every
' sezionale into a filterable, read-only grid. Command1 rebuilds the StampaIva work table, loads
' treatment descriptions and rates into arrays indexed by treatment id, opens the year's
' movements, reads the last register number and page, and then calls StampaMdb. The handlers share
' form-level state such as rrcd0, rrcd2, cn, TblInput, the arrays, Pagina and Progressivo, and
' they do nothing while C_Sezionale_Iva or C_TipoIva is empty.
Imports System.Data.SqlClient

Partial Friend Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    Private Sub DCSezionale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Leave

        ' Both the sezionale id and the IVA type must be present, otherwise leaving the control
        ' changes nothing; the id is concatenated into the query as it stands.
        If Not IsNt(C_Sezionale_Iva) And Not IsNt(C_TipoIva) Then
            TblInput = " select * from ivasezionale where id =  " & C_Sezionale_Iva
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ' The IVA type picks the date column: A, RA and AR read the purchases date, V, VR
                ' and VD the sales date, C the corrispettivi date; any other type leaves
                ' DataDefinitiva as it was.
                If C_TipoIva = "A" Or C_TipoIva = "RA" Or C_TipoIva = "AR" Then
                    DataDefinitiva = rrcd0.Fields("UltimaDataAcquistir").Value


                Else
                    If C_TipoIva = "V" Or C_TipoIva = "VR" Or C_TipoIva = "VD" Then
                        DataDefinitiva = rrcd0.Fields("UltimaDatavenditer").Value
                    Else
                        If C_TipoIva = "C" Then
                            DataDefinitiva = rrcd0.Fields("UltimaDataCorrispettiviR").Value
                        End If
                    End If

                End If
            End If
            'ramo periodico trimestrale

            Select Case Liquidazione
                ' Quarterly branch, chosen by the form-level Liquidazione value, while the step
                ' added comes from the record's Liquidazione field. June with a field of 3 gives
                ' Int(9/3) = 3; December with 3 gives Int(15/3) = 5, which wraps to quarter 1 of
                ' the next year.
                Case 3


                    Me.Mese.Text = Int((Month(DataDefinitiva) + rrcd0.Fields("Liquidazione").Value) / 3)
                    Me.Anno.Text = Year(DataDefinitiva)
                    If CDbl(Me.Mese.Text) = 5 Then
                        Me.Mese.Text = 1
                        Me.Anno.Text = CDbl(Me.Anno.Text) + 1
                    End If
                ' Monthly branch: the field is added to the month, so December plus 1 gives 13,
                ' which wraps to month 1 of the following year; only the value 13 is wrapped.
                Case Else


                    Me.Mese.Text = Month(DataDefinitiva) + rrcd0.Fields("Liquidazione").Value
                    Me.Anno.Text = Year(DataDefinitiva)

                    If CDbl(Me.Mese.Text) = 13 Then
                        Me.Mese.Text = 1
                        Me.Anno.Text = CDbl(Me.Anno.Text) + 1
                    End If

            End Select
            ' The record is closed only after the Select because both branches still read its
            ' Liquidazione field.
            rrcd0.Close()
            Me.Mese.Focus()
        End If
    End Sub
    Private Sub Ridimensiona()
        ' An error shows its message and Resume Next continues with the following statement, so a
        ' failure part way still lets the rest of the grid set-up run.
        On Error GoTo L0

        Apri_Cs()

        ' The column order matters because the formatting below addresses columns by position: 0
        ' idautonumber, 1 idsede, 2 id, 3 descrizione, 4 and 5 the two last definitive dates.
        sql = "select "
        sql += vbCrLf & "idautonumber"
        sql += vbCrLf & ",IvaSezionale.idsede"
        sql += vbCrLf & ",id"
        sql += vbCrLf & ",descrizione "
        sql += vbCrLf & ", ultimadataacquistir As DataAcquistiDef"
        sql += vbCrLf & ", Ultimadatavenditer as DataVenditeDef "
        sql += vbCrLf & " from IvaSezionale "
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " ivasezionale.id"


        Elenco = New DataTable


        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()
        ' The reader's rows are copied fully into Elenco, so the grid keeps its data after the
        ' connection is closed at Cs_close.
        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()


        Me.DataGrid1.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource
        bindingSource1.DataSource = Elenco
        DataGrid1.DataSource = Nothing
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bindingSource1


        ' Each column header is replaced by an auto-filter header cell wrapping the existing one,
        ' and each column gets a 10.2 pixel font.
        If Not DataGrid1.DataSource Is Nothing Then
            For Each oClm As DataGridViewColumn In DataGrid1.Columns
                oClm.HeaderCell() = New DataGridViewAutoFilterColumnHeaderCell(oClm.HeaderCell)
                oClm.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If

        Me.DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        Me.DataGrid1.ReadOnly = True
        ' From here errors are ignored silently, so a grid with fewer columns than expected just
        ' skips the lines that don't apply.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' Columns 0 and 1 hold the internal key and the sede and are hidden; column 1 still gets a
        ' header text.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(1).HeaderText = " Sede" & vbCrLf & " Gest.Iva"

        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(2).HeaderText = "    Sez. " & vbCrLf & "    "
        DataGrid1.Columns(3).Width = 200
        DataGrid1.Columns(3).HeaderText = "    Sez. " & vbCrLf & "    "
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(4).HeaderText = "    Data" & vbCrLf & "Def.Acq."
        DataGrid1.Columns(5).Width = 90
        DataGrid1.Columns(5).HeaderText = "    Data" & vbCrLf & "Def.Vend."

        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGrid1.Columns(1).ReadOnly = True
        Me.DataGrid1.Columns(2).ReadOnly = True
        Me.DataGrid1.Columns(3).ReadOnly = True
        Call Syvabex.TraduciPForm1DG.TraduciFormDataGrid_I_Iva_stamparegistri()

        Exit Sub
L0:
        MsgBox(Err.Description())
        Resume Next
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Printing needs IVA type, sezionale and year; any missing one returns without a message.
        If IsNt(C_TipoIva) Then Exit Sub
        If IsNt(C_Sezionale_Iva) Then Exit Sub
        If IsNt(Me.Anno.Text) Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The drop runs with errors ignored so a missing StampaIva table does not stop the run;
        ' recreating it empty discards rows from a previous print.
        On Error Resume Next
        EseguiSqlComm("DRop table StampaIva")
        On Error GoTo L0

        sql = "CREATE TABLE [dbo].[StampaIva]("
        sql += vbCrLf & " [ID] [int] IDENTITY(1,1) Not NULL,"
        sql += vbCrLf & " [Pagina] [int] NULL,"
        sql += vbCrLf & " [Riga] [int] NULL,"
        sql += vbCrLf & " [Nome] [nvarchar](255) NULL,"
        sql += vbCrLf & " [PIva] [nvarchar](255) NULL,"
        sql += vbCrLf & " [Progressivo] [int] NULL,"
        sql += vbCrLf & " [DataReg] [smalldatetime] NULL,"
        sql += vbCrLf & " [NumeroFattura] [nvarchar](15) NULL,"
        sql += vbCrLf & " [Descrizione] [nvarchar](60) NULL,"
        ' Rate and amount columns are nvarchar, so these values are stored as text.
        sql += vbCrLf & " [Aliquota] [nvarchar](18) NULL,"
        sql += vbCrLf & " [ImponibileEuro] [nvarchar](18) NULL,"
        sql += vbCrLf & " [IvaDeducibile] [nvarchar](18) NULL,"
        sql += vbCrLf & " [IvaNonDeducibile] [nvarchar](18) NULL,"
        sql += vbCrLf & " [QuotaDeduzione] [nvarchar](18) NULL"
        sql += vbCrLf & " ) "

        EseguiSqlComm(sql)

        '' Trattamenti
        TblInput = "SELECT max(IdAutoNumber) AS Righe FROM IvaTrattamento"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' F is one more than the highest treatment id and every array below is sized 0 to F, so a
        ' treatment's IdAutonumber is used directly as the index; ids up to 40 give F = 41 and
        ' arrays of 42 elements.
        F = rrcd0.Fields("Righe").Value + 1

        rrcd0.Close()

        ReDim DescrizioneArray(F)


        ReDim AliqArray(F)
        ReDim DetrArray(F)

        ReDim ImpArray(F)
        ReDim IvDArray(F)
        ReDim IvNDArray(F)

        ReDim PImpArray(F)
        ReDim PIvDArray(F)
        ReDim PIvNDArray(F)

        ReDim TImpArray(F)
        ReDim TIvDArray(F)
        ReDim TIvNDArray(F)

        rrcd0.Open("select * from ivatrattamento order by idautonumber", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While Not rrcd0.EOF

            ' Each treatment row fills its description and rate slot by id; ids with no row keep
            ' their default value.
            Stringa = Trim(rrcd0.Fields("descrizione").Value)
            DescrizioneArray(rrcd0.Fields("IdAutonumber").Value) = Stringa
            If Not IsNt(rrcd0.Fields("Aliquota").Value) Then
                AliqArray(rrcd0.Fields("IdAutonumber").Value) = rrcd0.Fields("Aliquota").Value
            ElseIf Not IsDBNull(rrcd0.Fields("Articolo").Value) Then
                ' Treatments without a rate show their Articolo text in the rate column instead;
                ' with neither, such as the invoice total, the rate column stays empty.
                AliqArray(rrcd0.Fields("IdAutonumber").Value) = rrcd0.Fields("Articolo").Value
            End If
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()

        ' The three groups of per-treatment totals are zeroed from index 1 to F; index 0 is not
        ' touched.
        For L = 1 To F
            ImpArray(L) = 0
            IvDArray(L) = 0
            IvNDArray(L) = 0

            PImpArray(L) = 0
            PIvDArray(L) = 0
            PIvNDArray(L) = 0

            TImpArray(L) = 0
            TIvDArray(L) = 0
            TIvNDArray(L) = 0
        Next L

        TblInput = "SELECT  P.TipoIva,"
        TblInput += " P.SezIva,"
        TblInput += " P.DataTransazione,"
        TblInput += " P.NumeroFattura, "
        TblInput += " contatti.NomeSocietà, "
        TblInput += " P.NumeroFatturaAcquisto, "
        TblInput += " P.DataFattura,"
        TblInput += " P.TraIva,"
        TblInput += " T.tipo,"

        TblInput += " P.Aliquota, "
        TblInput += " P.QuotaDeduzione, "
        TblInput += " P.idcontatto, "
        TblInput += " p.idValuta,"
        TblInput += " P.TassoCambio,"
        TblInput += " P.ImportoDepositi, "
        TblInput += " P.ImportoPrelievi, "
        TblInput += " P.EuroDepositi,"
        TblInput += " P.europrelievi"

        TblInput += " FROM partitadoppia as P  "
        TblInput += " LEFT OUTER JOIN contatti "
        TblInput += " ON p.IDContatto = contatti.IdContatto"
        TblInput += " LEFT OUTER JOIN ivaTrattamento as T "
        TblInput += " ON T.Idautonumber = P.TraIva"

        ' LIKE with wildcards on both sides means type V also matches VR and VD, and A matches RA
        ' and AR; single quotes in the type are doubled.
        TblInput += " WHERE     (P.SezIva =" & C_Sezionale_Iva
        TblInput += ") AND (P.TipoIva like '%" & Replace(C_TipoIva, "'", "''")

        TblInput += "%')"

        TblInput += " and (P.DataTransazione BETWEEN"
        ' The period is the whole year in Anno, from 1 January to 31 December, and Mese is not
        ' read; dates are written as year-month-day text and converted with style 102.
        Mese_Prima = DateSerial(CInt(Me.Anno.Text), 1, 1)
        TblInput += " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "

        Stringa = DateSerial(CInt(Me.Anno.Text), 12, 31)
        TblInput += " and CONVERT(DATETIME,  '" & Year(CDate(Stringa)) & "-" & Month(CDate(Stringa)) & "-" & Day(CDate(Stringa)) & "',102))"
        Mese_Ultimo = CDate(Stringa)


        ' This order keeps the rows of one invoice together: date, invoice number, contact
        ' descending, then treatment.
        TblInput += " ORDER BY P.DataTransazione,P.NumeroFattura,  p.idcontatto desc, P.TraIva"

        SalvaInTxtComando(TblInput)
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no movements the cursor is restored, rrcd0 closed and the sub left before any
        ' numbering is read.
        If rrcd0.EOF Then

            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("Nessuna Registrazione in Iva nel periodo dal " & Mese_Prima & " al " & Stringa)
            rrcd0.Close()
            Exit Sub
        End If

        ' Page and progressive start at zero and take the sezionale's stored last values when
        ' present; type C, and any type other than purchases or sales, keeps zero.
        Pagina = 0
        Progressivo = 0
        ' verifico l'ultimo progressivo  numero registrazione
        TblInput = " select * from ivasezionale where id = " & C_Sezionale_Iva
        rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd2.EOF Then
            rrcd2.MoveFirst()
            If C_TipoIva = "A" Or C_TipoIva = "RA" Or C_TipoIva = "AR" Then
                If Not IsDBNull(rrcd2.Fields("ultimoprogressivoAcquisti").Value) Then
                    Progressivo = rrcd2.Fields("ultimoprogressivoAcquisti").Value

                End If
                If Not IsDBNull(rrcd2.Fields("UltimaPaginaAcquisti").Value) Then
                    Pagina = rrcd2.Fields("UltimaPaginaAcquisti").Value

                End If
            Else
                If C_TipoIva = "V" Or C_TipoIva = "VR" Or C_TipoIva = "VD" Then
                    If Not IsDBNull(rrcd2.Fields("Ultimoprogressivovendite").Value) Then
                        Progressivo = rrcd2.Fields("Ultimoprogressivovendite").Value
                    End If

                    If Not IsDBNull(rrcd2.Fields("UltimaPaginaVendite").Value) Then
                        Pagina = rrcd2.Fields("UltimaPaginaVendite").Value
                    End If

                End If

            End If

        End If


        rrcd2.Close()
        If IsNt(Pagina) Then Pagina = 0
        ' PaginaPrima keeps the starting page.
        PaginaPrima = Pagina

        'Imposto i Parametri -
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' rrcd0 is still open on the year's movements when StampaMdb is called.
        StampaMdb()


        Exit Sub
' An error after the table drop shows its message, closes rrcd0 if it is open and leaves the sub.
L0:

        MsgBox(Err.Description())
        If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()


    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        ' Closes the form without printing anything.
        Me.Close()


    End Sub


End Class
