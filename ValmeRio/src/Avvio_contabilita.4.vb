Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Friend Class Avvio_contabilita
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Button6 and Button8 open the same ChiusuraCCG form under the same check.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            TreatForms.LoadForm("ChiusuraCCG", True)
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' All three flags must be True, and each failing flag shows the same message, so the user is
    ''' not told which permission is missing.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            If AB_Bilancio = False Then
                MsgBox(S_NonAutorizzato)
            Else
                If AB_DataBilancio = False Then
                    MsgBox(S_NonAutorizzato)
                Else
                    TreatForms.LoadForm("ChiusurPerFineEs", True)
                    Me.Hide()
                End If
            End If
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            TreatForms.LoadForm("ChiusuraC_PAtrimonialiACurr", True)
            Me.Hide()
        End If
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            TreatForms.LoadForm("ChiusuraCCG", True)
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Buttons 10, 11, 12, 14, 15, 17 and 18 open their forms without checking any permission flag.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        TreatForms.LoadForm("ChiusuraPatrimonialiArrotondamento", True)
        Me.Hide()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        TreatForms.LoadForm("ChiusuraPatrimonialiBadge", True)
        Me.Hide()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        TreatForms.LoadForm("ChiusuraPatrimonialiSedeAuto", True)
        Me.Hide()
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            TreatForms.LoadForm("ChiusuraTrasfFondi", True)
            Me.Hide()
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        TreatForms.LoadForm("ChiusuraPatrimonialiCAuto", True)
        Me.Hide()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        TreatForms.LoadForm("ChiusuraDiffCambi", True)
        Me.Hide()
    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        TreatForms.LoadForm("ChiusuraPatrimoniali", True)
        Me.Hide()
    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        TreatForms.LoadForm("ChiusuraDebitoriCAuto", True)
        Me.Hide()
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            ' AzzeraII runs only on the authorized path, before Movimenti_Apertura is loaded.
            AzzeraII()
            TreatForms.LoadForm("Movimenti_Apertura", True)
            Me.Hide()
        End If
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
        Else
            TreatForms.LoadForm("ImportaFE", True)
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' DataGrid2 is untyped, so every member access is late-bound. Under the Errore handler a
    ''' failing step shows its message, and Resume Next carries on with the following statement, so
    ''' a failed query still reaches the grid setup.
    ''' </summary>
    Public Sub RidimensionaIntestazione(ByVal DataGrid2)
        On Error GoTo Errore

        ' The INNER JOINs drop any invoice without a matching contact, project or document type.
        ' Rows are sorted by company name, then transaction number.
        sql = " SELECT        "
        sql &= vbNewLine & " C.NomeSocietà"
        sql &= vbNewLine & " , FE.NumeroTransazione"
        sql &= vbNewLine & " , FE.DataTransazione"
        sql &= vbNewLine & " , FE.DataReport"
        sql &= vbNewLine & " , FE.Data"
        sql &= vbNewLine & " , FE.Causale"
        sql &= vbNewLine & " , P.TitoloBreve"
        sql &= vbNewLine & " , FE.TipoDocumento"
        sql &= vbNewLine & " , TD.Descrizione"
        sql &= vbNewLine & " , FE.ISOVal"
        sql &= vbNewLine & " , FE.ImportoTotaleDocumento"
        sql &= vbNewLine & " FROM  FattureElettroniche AS FE"
        sql &= vbNewLine & " INNER JOIN   contatti AS C ON FE.IdContatto = C.IdContatto "
        sql &= vbNewLine & " INNER JOIN   progetti AS P ON FE.IdProgettoRendiconto = P.ID "
        sql &= vbNewLine & " INNER JOIN   FE_TipoDoc AS TD ON FE.TipoDocumento = TD.Codice"
        sql &= vbNewLine & " WHERE 1 = 1"
        ' The comparison is strict, so transactions dated exactly on Id_DataBilancio are excluded.
        ' StringaData's text is spliced directly into the SQL.
        sql &= vbNewLine & " AND FE.DataTransazione > " & StringaData(Id_DataBilancio)
        sql &= vbNewLine & " ORDER BY"
        sql &= vbNewLine & " C.NomeSocietà"
        sql &= vbNewLine & " , FE.NumeroTransazione"

        ' cs2 stays open only until the reader has been fully copied into the DataTable, and is
        ' closed further down.
        Apri_Cs2()
        Dim tabellaPagamenti As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql
        tabellaPagamenti.Clear()
        tabellaPagamenti.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim Bs2 As New BindingSource
        Bs2.DataSource = tabellaPagamenti
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Bs2

        If DataGrid2.DataSource IsNot Nothing Then

            ' Each column header is wrapped in an auto-filter header cell that keeps the original
            ' cell, and each column gets a 10.2-pixel font.
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        cs2.Close()
        DataGrid2.Refresh()
        FormattaIntestazione(DataGrid2)
        ' From here on, errors are ignored silently instead of going to Errore, so a missing
        ' column index just skips that line.
        On Error Resume Next
        ' Indexes follow the SELECT order: 0 is NomeSocietà, 3 is DataReport (hidden), 9 is ISOVal
        ' and 10 is ImportoTotaleDocumento.
        DataGrid2.Columns(0).Width = 180
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(4).Width = 70
        DataGrid2.Columns(5).Width = 180
        DataGrid2.Columns(6).Width = 180
        DataGrid2.Columns(7).Width = 50
        DataGrid2.Columns(8).Width = 150
        DataGrid2.Columns(9).Width = 50
        DataGrid2.Columns(0).Headertext = "Fornitore"
        DataGrid2.Columns(1).Headertext = "Nr.Reg"
        DataGrid2.Columns(2).Headertext = "Data Reg."
        DataGrid2.Columns(3).Headertext = "Data Rep."
        DataGrid2.Columns(4).Headertext = "Data F."
        DataGrid2.Columns(5).Headertext = "Causale"
        DataGrid2.Columns(6).Headertext = "Progetto Comp."
        DataGrid2.Columns(7).Headertext = "Tipo"
        DataGrid2.Columns(8).Headertext = "Tipo Documento"
        DataGrid2.Columns(9).Headertext = "Val"
        ' The loop covers only column 10, the document total. For example, 1234.5 is shown as
        ' 1,234.50 under a culture with comma grouping.
        For i = 10 To 10
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

' Exit Sub keeps the normal path from falling into the Errore block.
Exit Sub
Errore:
    MsgBox(Err.Description)
Resume Next
    End Sub
    ''' <summary>
    ''' Paints every column light yellow and marks each column read-only, even though the grid
    ''' itself is set editable, so no cell can be edited. On Error Resume Next skips anything the
    ''' passed object does not support.
    ''' </summary>
    Private Sub FormattaIntestazione(ByVal DataGrid2 As Object)
        On Error Resume Next
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            .ReadOnly = False
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' Each click reruns the query and binds a new DataTable through a new BindingSource.
    ''' </summary>
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        RidimensionaIntestazione(Me.DataGrid2)
    End Sub
End Class
