Imports System.Data.SqlClient

Partial Friend Class FrmNoteDiDebito
    Inherits System.Windows.Forms.Form
    'per le colonne formattate
    Private Const MARGIN_SIZE As Short = 60
    ''' <summary>
    ''' Filled from the query in the Load handler and wrapped in a BindingSource, so the grid's
    ''' columns follow the SELECT order.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    Dim Ssql As String
    Private StringaCs As String
    Private StringaExportDataGrid1 As String
    ''' <summary>
    ''' Form-level counter shared by both loops in the Load handler.
    ''' </summary>
    Dim i As Short

    ''' <summary>
    ''' Builds the query, loads it into Elenco, binds the grid, then fixes headers, fonts, widths,
    ''' number formats and read-only state.
    ''' </summary>
    Private Sub FrmNoteDiDebito_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim m_SQLCmd As SqlCommand
        Dim src As BindingSource

        Dim c As DataGridViewColumn
        Dim d As System.Collections.IEnumerator
        ' The inner joins drop any note whose currency, account or project has no match; the left
        ' join keeps notes with no site, leaving Città empty.
        Ssql = "select "

        Ssql &= " NoteDiDebito.DataTransazione AS [Data Pn], "
        Ssql &= " progetti.TitoloBreve as Progetto, "
        Ssql &= " NoteDiDebito.QuotaForfait AS [Quota Forfait], "
        Ssql &= " NoteDiDebito.EuroImponibile AS [Base Calcolo],"
        Ssql &= " NoteDiDebito.EuroDepositi AS [Importo Nota Debito],"
        Ssql &= " conti.NomeConto as Conto, "
        Ssql &= " valute.Descrizione AS Valuta, "
        ' The alias text, spaces included, becomes the grid's column header.
        Ssql &= " NoteDiDebito.Descrizione as [Descrizione    Movimento],"
        Ssql &= " NoteDiDebito.DataNotaDebito as Data, "
        Ssql &= " NoteDiDebito.IDNota as N_Nota,"
        Ssql &= " NoteDiDebito.NumeroTransazione AS [Numero Pn],"
        Ssql &= " elencosedi.Città, "
        Ssql &= " NoteDiDebito.IdNumeroTransazioneRegistrato as Reg_Pn"
        Ssql &= " FROM "
        Ssql &= " NoteDiDebito INNER JOIN"
        Ssql &= " valute ON NoteDiDebito.idValuta = valute.Id "
        Ssql &= " INNER JOIN conti "
        Ssql &= " ON NoteDiDebito.IDConto = conti.IdConto "
        Ssql &= " INNER JOIN progetti "
        Ssql &= " ON conti.IdProgetto = progetti.ID "
        Ssql &= " LEFT OUTER JOIN elencosedi ON NoteDiDebito.IDSede = elencosedi.IdSede"

        Ssql &= " ORDER BY"
        Ssql &= " NoteDiDebito.DataTransazione, "
        Ssql &= " NoteDiDebito.NumeroTransazione, "
        Ssql &= " NoteDiDebito.DataNotaDebito, "
        Ssql &= " progetti.TitoloBreve"


        Call Apri_Cs()

        Elenco = New DataTable

        m_SQLCmd = New SqlCommand
        m_SQLCmd = cs.CreateCommand
        With m_SQLCmd
            .CommandText = Ssql
            ' Keeps a copy of the query text.
            StringaExportDataGrid1 = .CommandText

            Elenco.Clear()

            ' The error jump covers only the reader load; it is switched off right after, so later
            ' failures are not routed to ErroreElenco.
            On Error GoTo ErroreElenco
            ' Load builds Elenco's columns from the reader's schema, in SELECT order.
            Elenco.Load(.ExecuteReader)
            On Error GoTo 0

            .Dispose()
        End With

        'qui devo prendere i dati dal recordset e trasferirli su DataGrid1
        DataGrid1.InitializeLifetimeService()

        src = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = src

        If Not DataGrid1.DataSource Is Nothing Then
            d = DataGrid1.Columns.GetEnumerator
            Do While d.MoveNext

                c = CType(d.Current, DataGridViewColumn)
                ' Wraps the existing header so each column gets a filter dropdown.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Loop
            If TypeOf d Is IDisposable Then
                TryCast(d, IDisposable).Dispose()
            End If
        End If

        ' Automatic sizing runs first, and the fixed widths below then override it for the first
        ' ten columns.
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.AutoResizeRows()

        Call Cs_close(cs, m_SQLCmd)


        DataGrid1.ReadOnly = True

        ' Any failing assignment below is skipped silently, for example when the result has fewer
        ' columns than the indexes used.
        On Error Resume Next
        With DataGrid1
            ' Columns 0 to 9 map to Data Pn through N_Nota; Numero Pn, Città and Reg_Pn keep their
            ' automatic widths.
            .Columns(0).Width = 90
            .Columns(1).Width = 220
            .Columns(2).Width = 100
            .Columns(3).Width = 100
            .Columns(4).Width = 100
            .Columns(5).Width = 300
            .Columns(6).Width = 80
            .Columns(7).Width = 250
            .Columns(8).Width = 120
            .Columns(9).Width = 70

            'imposto la formattazione in euro e dimensioni standard
            For i = 2 To 4
                ' Columns 2 to 4 are the three amounts; 1234.5 shows as 1,234.50, with separators
                ' taken from the current culture.
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i

            'N.B. PER LE VALUTE ESTERE ANCHE SE IN NOTADEBITO IN CONTI LA VALUTA
            'E' ESCLUSIVAMENTE PER I CONTI IN UFFICIO (NOI NON ABBIAMO I FORFAIT PER
            'PAGARE ALL'ESTERO) QUI LI FACCIAMO COMPARIRE SE MAI DOVESSERO SERVIRE
            'SEMPLICEMENTE PER INFORMAZIONE.

            For i = 0 To .Columns.Count - 1
                DataGrid1.Columns(i).ReadOnly = True
            Next i
        End With
        ' Stops a successful load from falling into the error block.
        Exit Sub

        ' A failing query closes the connection, then its error goes on to the caller as before.
ErroreElenco:
        ' Closes the connection before the error is raised again.
        Call Cs_close(cs, m_SQLCmd)
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    Private Sub CmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CmdClose.Click
        Me.Close()
        ' Runs after the form has closed.
        Call Back_Form()
    End Sub


    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        ' Any error in this handler is ignored.
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        'espande la dimensione delle righe del foglio per far vedere tutto
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub
    ''' <summary>
    ''' Keeps the grid 30 pixels narrower than the form and 50 pixels above its bottom edge: an 800
    ''' by 600 form with the grid's top at 40 gives a grid 770 wide and 510 high.
    ''' </summary>
    Private Sub FrmNoteDiDebito_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        DataGrid1.Width = Me.Width - 30
        DataGrid1.Height = Me.Height - DataGrid1.Top - 50
    End Sub
End Class
