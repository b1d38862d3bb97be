Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Math
Imports DayBook20.DgvFilterPopup

Friend Class ContabilizzaPdSedeValEuro
    Inherits System.Windows.Forms.Form

    Dim StringaExportDataGrid2 As String
    Dim Command As SqlCommand = New SqlCommand
    Dim C_idgruppo1, C_idgruppo2, C_idgruppo3 As Double
    ''' <summary>
    ''' Passi holds the row count, then the progress-bar step per row.
    ''' </summary>
    Dim Passi, Passo_attuale As Double
    Dim i As Integer
    ''' <summary>
    ''' First and last transaction numbers written by the current import run.
    ''' </summary>
    Dim PrimoNumero, LastRcdNumber As Long
  Dim iii As Integer

  ''' <summary>
  ''' The grid is reloaded before and after the import, so the row count reflects the staging table.
  ''' </summary>
  Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
    Call Ridimensiona()
    Me.Cursor = Cursors.WaitCursor
    Call Spese()
    Me.Cursor = Cursors.Default
    Call Ridimensiona()
  End Sub
  ''' <summary>
  ''' Open recordsets are closed before the form closes. Errors here do not stop closing.
  ''' </summary>
  Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        On Error Resume Next
        Call Close_rrcd()
        Call Ridimensiona()
        Me.Close()
    End Sub

	''' <summary>
	''' The grid fills the window, and the button frame follows its bottom edge.
	''' </summary>
	Private Sub ContabilizzaPdSedeValEuro_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
    On Error Resume Next
    DataGrid2.Width = Me.Width - 30
    DataGrid2.Height = Me.Height - Frame2.Height - 40 - 100
    Frame2.SetBounds(Frame2.Left, DataGrid2.Height + DataGrid2.Top + 10, 0, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y)
    Label21.Width = Me.Width
    Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
  End Sub
''' <summary>
''' The column order here fixes the grid column indexes used in Ridimensiona. Columns 14 to 17 are
''' the four amounts, and from 24 on are the id columns. Adding a column shifts all of these.
''' </summary>
Private Function QuerySql() As String
    Dim SQL As String
    SQL = ""
    SQL = "Select "

    ' Each machine has its own staging table, named after NomePc.
    SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".ID, "

    SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataTransazione,"
    SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataReport, "
    SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DataDoc, "


    SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Progetto,"
        SQL = SQL & vbCrLf & " progetti.TitoloBreve, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Conto, "
        SQL = SQL & vbCrLf & " conti.contoreport + ' ' + conti.NomeConto, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Badge, "
        SQL = SQL & vbCrLf & " B1.Nomesocietà AS NomeContatto, "

        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Description, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Ref_Nr, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Curr, "
        SQL = SQL & vbCrLf & " valute.Descrizione,"
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Dare, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".Avere, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".DareE, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".AvereE, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".ContoCp , "
        SQL = SQL & vbCrLf & " conti_1.NomeConto AS ControPartita,"
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".BadgeCp, "
        SQL = SQL & vbCrLf & " B2.Nomesocietà, "

        SQL = SQL & vbCrLf & " E1.città as Comp,"
        SQL = SQL & vbCrLf & " elencosedi.città as Field,"


        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".IDAutonumber, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idprogetto, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idvaluta, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".IdContoCp , "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idconto, "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idContatto,"
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idContattoCp,"

        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idSedeAmm,"
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idSedeCompetenza "

        SQL = SQL & vbCrLf & " FROM         "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & " "

        ' Left joins keep staging rows whose ids match nothing, so they still appear with empty
        ' names.
        SQL = SQL & vbCrLf & " left JOIN contatti B1 ON "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idcontatto = B1.IdContatto "

        SQL = SQL & vbCrLf & " left JOIN contatti B2 ON "
        SQL = SQL & vbCrLf & " ImportaDaXlsMe" & NomePc & ".idcontattoCp = B2.IdContatto "

        SQL = SQL & vbCrLf & " left JOIN conti "
        SQL = SQL & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idconto = conti.IdConto "

        SQL = SQL & vbCrLf & " left JOIN progetti "
        SQL = SQL & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idprogetto = progetti.ID "

        SQL = SQL & vbCrLf & " left JOIN valute "
        SQL = SQL & vbCrLf & " ON ImportaDaXlsMe" & NomePc & ".idvaluta = valute.Id "

        SQL = SQL & vbCrLf & " left JOIN conti conti_1"
        SQL = SQL & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".IdContoCp = conti_1.IdConto"

        SQL = SQL & vbCrLf & " left JOIN elencosedi"
        SQL = SQL & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".Idsedeamm = elencosedi.IdSede"

        SQL = SQL & vbCrLf & " left JOIN elencosedi E1"
        SQL = SQL & vbCrLf & "  ON ImportaDaXlsMe" & NomePc & ".Idsedecompetenza = E1.Idsede"

        QuerySql = SQL
    End Function

    ''' <summary>
    ''' Looks up a contact from the first word of Description and returns it with its register-type
    ''' account. Nothing changes when Description is empty or no contact matches.
    ''' </summary>
    Private Sub cerca_nome(ByRef idconto As Integer, ByRef idContatto As Integer)
        Dim ii As Integer
        Dim idc As Integer

        If IsNt(rrcd0("Description").Value) Then
            Exit Sub
        End If
        i = 0
        idc = CShort(ii)
        ' Leading spaces are skipped, and the loop always ends after the first word. A description
        ' without a space is used whole.
        For i = idc To Len(rrcd0("Description").Value) - 2
RB:
            ii = i + 1
            i = InStr(ii, rrcd0("Description").Value, " ")
            If i = ii Then GoTo RB
            If i > 0 Then
                Stringa = Mid(rrcd0("Description").Value, ii, i - ii)
            Else
                Stringa = Mid(rrcd0("Description").Value, 1, Len(rrcd0("Description").Value))
            End If
            ' Dots become spaces before the prefix search. For example, "ab.cd ef" searches for
            ' names starting with "ab cd".
            Stringa = Replace(Stringa, ".", " ")
            sql = "select idcontatto "
            sql = sql & " from contatti"
            sql = sql & " where nomesocietà "
            ' Single quotes are doubled so the name stays inside the SQL literal.
            sql = sql & " like '" & Replace(Stringa, "'", "''") & "%'"
            rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd20.EOF Then
                idContatto = CInt(rrcd20("idContatto").Value)
                rrcd20.Close()
                idconto = IdContoRiLeggi(idContatto)
                Exit Sub
            Else
                rrcd20.Close()
            End If
            Exit For
        Next
    End Sub
    ''' <summary>
    ''' Returns the account of the contact's register type, not an account stored on the contact.
    ''' </summary>
    Public Function IdContoRiLeggi(ByRef idContatto As Integer)
        Dim idTipoanagrafica As Integer
        Dim K_idconto As Double

        TblInput3 = "Select * from Contatti where Idcontatto = " & idContatto

        Dim KKrrcd_1 As ADODB.Recordset
        KKrrcd_1 = New ADODB.Recordset
        KKrrcd_1.let_ActiveConnection(S_C_sql)
        KKrrcd_1.Open(TblInput3, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If KKrrcd_1.EOF Then
            MsgBox("Code is missing")
            GoTo BC
        End If

        KKrrcd_1.MoveFirst()
        idTipoanagrafica = KKrrcd_1("idtipoanagrafica").Value
        KKrrcd_1.Close()

        TblInput3 = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & idTipoanagrafica

        KKrrcd_1.Open(TblInput3, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        KKrrcd_1.MoveFirst()
        K_idconto = KKrrcd_1("idconto").Value

BC:
        KKrrcd_1.Close()
        KKrrcd_1 = Nothing
        Return K_idconto
    End Function
    ''' <summary>
    ''' Resets the group ids, loads the global site and fills the grid.
    ''' </summary>
    Private Sub ContabilizzaPdSedeValEuro_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Me.Text = Nome_Azienda & "  -  Prireno - Ledgerline Systems"
    C_idgruppo1 = 0
    C_idgruppo2 = 0
    C_idgruppo3 = 0
    On Error Resume Next
    Call IdSedeGlobal()
    On Error Resume Next
    System.Windows.Forms.Cursor.Current = Cursors.Default
    Call Ridimensiona()

    Me.Cursor = Cursors.Default

    Command1.Enabled = True
    Command1.Visible = True
    Command1.TabStop = True
    Command1.Focus()
    Exit Sub
ErrLoad:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Reloads the staging rows into the grid, ordered by ID, and sets the column layout. Errors
    ''' are ignored, so an empty or missing table leaves the grid as it was.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = QuerySql() & " order by ImportaDaXlsMe" & NomePc & ".ID"
        Call Apri_Cs()
        Dim dataSet As DataTable = New DataTable()
        dataSet = New DataTable()
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText
        dataSet.Clear()
        dataSet.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim data As BindingSource = New BindingSource(dataSet, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = data

        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command)

        DataGrid2.ReadOnly = True

        ' These widths depend on the column order in QuerySql.
        DataGrid2.Columns(0).Width = 68
        DataGrid2.Columns(1).Width = 80
        DataGrid2.Columns(2).Width = 80
        DataGrid2.Columns(3).Width = 80
        DataGrid2.Columns(4).Width = 80
        DataGrid2.Columns(5).Width = 100
        DataGrid2.Columns(6).Width = 95
        DataGrid2.Columns(7).Width = 180
        DataGrid2.Columns(8).Width = 100
        DataGrid2.Columns(9).Width = 100
        DataGrid2.Columns(10).Width = 180
        DataGrid2.Columns(11).Width = 95
        DataGrid2.Columns(12).Width = 68
        DataGrid2.Columns(13).Width = 68

        DataGrid2.Columns(18).Width = 95
        DataGrid2.Columns(19).Width = 180
        DataGrid2.Columns(20).Width = 95
        DataGrid2.Columns(21).Width = 180
        DataGrid2.Columns(22).Width = 95
        DataGrid2.Columns(23).Width = 95
        For i = 14 To 17
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' The id columns stay in the grid for the import, but are hidden.
        For i = 24 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
        txtFileOrigine.Text = DataGrid2.RowCount


        With rrcd1
            ' The row count shown comes from the table itself, not from the grid, so a grid filter
            ' does not change it.
            sql = "Select count(id)  as NR from ImportaDaXlsMe" & NomePc & " "
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(rrcd1("NR").Value) Then
                    NumRighe.Text = FormatNumber(rrcd1("NR").Value, 0)
                End If
            End If
            .Close()
        End With

    End Sub
  
  ''' <summary>
  ''' Turns each valid staging row into a debit entry for Dare and a credit entry for Avere, then
  ''' removes the row from the staging table.
  ''' </summary>
  Private Sub Spese()

    Dim PrimoDocumento As Integer
    Dim RowCount As Integer
    Dim C As Boolean
    Dim id As Long
    Dim sql As String

    If MsgBox("Start import?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
      Exit Sub
    End If

    ' The grid is reloaded first, so row indexes match the staging table as it is now.
    Call Ridimensiona()
    RowCount = DataGrid2.RowCount

    ' Passi is turned into the progress step per row. For example, with Maximum 10000 and 40 rows,
    ' each row adds 250. A single row starts the bar at half and fills it at the end.
    Passi = RowCount
        Passo_attuale = 0
    ProgressBar1.Visible = True
    If Passi <= 1 Then
        ProgressBar1.Value = CInt(ProgressBar1.Maximum / 2)
    Else
        ProgressBar1.Value = CInt(ProgressBar1.Maximum / Passi)
        Passi = ProgressBar1.Maximum / Passi
    End If
    PrimoDocumento = 0

  ' This recordset is used only as the target of AddNew for new journal entries.
  sql = "Select * from PartitaDoppia where idtransazione =0"
  rrcd11.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
  
     Dim rrMax As New ADODB.Recordset

    Dim CountPD As Integer = 0
  
    C_rig = 0
    ' The grid is not reloaded inside this loop. Deleted staging rows stay visible and keep their
    ' indexes until the Ridimensiona call after the loop.
    While C_rig <> DataGrid2.RowCount

            ' Rows without a report date, a valid document date, both accounts, a project or a
            ' currency are skipped and stay in the staging table.
            If IsDBNull(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
                GoTo bs
            End If

            C = ControllaDate(DataGrid2.Rows(C_rig).Cells("dataTransazione").Value, DataGrid2.Rows(C_rig).Cells("DataReport").Value, 10000001, Id_SedeGlobale)
            C = ControllaDate(DataGrid2.Rows(C_rig).Cells("dataTransazione").Value, DataGrid2.Rows(C_rig).Cells("DataReport").Value, DataGrid2.Rows(C_rig).Cells("idprogetto").Value, Id_SedeGlobale)

            If Not IsDate(DataGrid2.Rows(C_rig).Cells("DataDoc").Value) Then
                GoTo bs
            End If

            If IsDBNull(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then
                GoTo bs
            End If

            If IsDBNull(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
                GoTo bs
            End If

            ' A row that posts to the same account on both sides is not imported.
            If DataGrid2.Rows(C_rig).Cells("idconto").Value = DataGrid2.Rows(C_rig).Cells("IdContoCP").Value Then
                GoTo bs
            End If

            If IsNt(DataGrid2.Rows(C_rig).Cells("idprogetto").Value) Then
                GoTo bs
            End If

      If IsNt(DataGrid2.Rows(C_rig).Cells("IdValuta").Value) Then
        GoTo bs
      End If

            CountPD = CountPD + 1

            If IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) And IsNt(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
                GoTo bs
            End If
            ' Rows with no counter-party contact are skipped when the counter-account belongs to a
            ' register type or uses badges. The same rule applies to the main account just below.
            If IsNt(DataGrid2.Rows(C_rig).Cells("idContattoCP").Value) Then
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
                    Dim rrcd_9 As Recordset
                    rrcd_9 = rrMax
                    rrcd_9.Open("select * from tipoanagrafica where idconto = " & DataGrid2.Rows(C_rig).Cells("IdContoCP").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd_9.EOF Then
                        rrcd_9.Close()
                        GoTo bs
                    Else
                        rrcd_9.Close()
                        rrcd_9 = Nothing
                        If F_UsaBadge(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
                            GoTo bs
                        End If

                    End If
                End If
            End If
            If IsNt(DataGrid2.Rows(C_rig).Cells("idContatto").Value) Then
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then
                    Dim rrcd_4 As Recordset

                    rrcd_4 = rrMax
                    rrcd_4.Open("select * from tipoanagrafica where idconto = " & DataGrid2.Rows(C_rig).Cells("idconto").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd_4.EOF Then
                        rrcd_4.Close()
                        GoTo bs
                    Else
                        rrcd_4.Close()
                        rrcd_4 = Nothing
                        If F_UsaBadge(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then
                            GoTo bs
                        End If
                    End If
                End If
            End If
            ' A new transaction number is drawn whenever the staging ID changes. The grid is
            ' ordered by ID, so consecutive rows with the same ID, and the debit and credit
            ' entries of one row, share one NumeroTransazione.
            If IsNt(id) Or Not id = DataGrid2.Rows(C_rig).Cells("id").Value Then
                AggiornaProgressivoPrimaNotaserie(iii)
                id = DataGrid2.Rows(C_rig).Cells("id").Value
            End If
            ' PrimoNumero keeps the first transaction number of this run and LastRcdNumber the
            ' latest. Both bound the range passed on after the loop.
            If PrimoDocumento = 0 Then
                PrimoNumero = iii
                PrimoDocumento = 1
            End If
            ' From here on, field errors are ignored. A failed assignment does not stop the row
            ' from being written or deleted.
            On Error Resume Next
            LastRcdNumber = iii
            If Not IsNt(DataGrid2.Rows(C_rig).Cells("dare").Value) Then
                rrcd11.AddNew()
                On Error Resume Next
                rrcd11("idsede").Value = Id_SedeGlobale
                rrcd11("NumeroTransazione").Value = iii
                rrcd11("ref_nr").Value = DataGrid2.Rows(C_rig).Cells("ref_nr").Value
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("nomecontatto").Value) Then rrcd11("ref_nr").Value = rrcd11("ref_nr").Value & " V. " & DataGrid2.Rows(C_rig).Cells("nomecontatto").Value
                rrcd11("dataTransazione").Value = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
                    rrcd11("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataReport").Value
                Else
                    rrcd11("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value
                End If
                rrcd11("DataFattura").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value
                rrcd11("idContatto").Value = 0
                rrcd11("idconto").Value = DataGrid2.Rows(C_rig).Cells("idconto").Value
                ' On badge accounts, the badge is taken from the row's contact and the contact
                ' itself is cleared. Otherwise, for accounts of a contact's register type, the
                ' contact is kept and the account is replaced by that register type's account.
                If F_UsaBadge(rrcd11("idconto").Value) Then
                    If Not IsNt(DataGrid2.Rows(C_rig).Cells("Badge").Value) Then
                        rrcd11("Badge").Value = F_Badge(DataGrid2.Rows(C_rig).Cells("idContatto").Value)
                    End If
                    rrcd11("idconto").Value = DataGrid2.Rows(C_rig).Cells("idconto").Value
                    rrcd11("idContatto").Value = 0
                ElseIf Not IsNt(DataGrid2.Rows(C_rig).Cells("idContatto").Value) And F_ContoDebitoAanagrafica(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then
                    rrcd11("idContatto").Value = DataGrid2.Rows(C_rig).Cells("idContatto").Value
                    rrcd11("idconto").Value = IdContoRiLeggi(DataGrid2.Rows(C_rig).Cells("idContatto").Value)
                End If
                ' Group and project are derived from the account after any replacement above, so
                ' these lines must stay below it.
                rrcd11("IdGruppo").Value = Conto_Collegato(rrcd11("idconto").Value)
                rrcd11("idprogetto").Value = Progetto_Collegato(rrcd11("idconto").Value)
                rrcd11("idprogettorendiconto").Value = DataGrid2.Rows(C_rig).Cells("idprogetto").Value
                rrcd11("idsedecompetenza").Value = Sede_progetto(rrcd11("idprogettorendiconto").Value)
                ' For this project id, the competence site comes from the staging row instead of
                ' from the project.
                If rrcd11("idprogettorendiconto").Value = 10000001 Then
          rrcd11("idsedecompetenza").Value = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
        End If

        ' When the staging row has no administrative site, the competence site is used.
        If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
          rrcd11("idsedeamm").Value = rrcd11("idsedecompetenza").Value
        Else
          rrcd11("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
        End If
        ' The description is cut to 60 characters, and an empty one is stored as "A".
        rrcd11("Description").Value = Trim(Mid(DataGrid2.Rows(C_rig).Cells("Description").Value, 1, 60))
                rrcd11("IdValuta").Value = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
                rrcd11("IdPrevidenza").Value = 0
                rrcd11("idPagamento").Value = 0
                rrcd11("importodepositi").Value = 0
                rrcd11("importoprelievi").Value = 0
                rrcd11("eurodepositi").Value = 0
                rrcd11("europrelievi").Value = 0


                rrcd11("importodepositi").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("dare").Value, 2)
                rrcd11("eurodepositi").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("dareE").Value, 2)


                ' A negative amount is moved to the opposite side as a positive value. For
                ' example, a dareE of -50.00 becomes eurodepositi 0 and europrelievi 50.00. The
                ' euro pair is handled before the currency pair.
                If rrcd11("europrelievi").Value < 0 Then
                    rrcd11("eurodepositi").Value = rrcd11("europrelievi").Value * -1
                    rrcd11("europrelievi").Value = 0
                End If
                If rrcd11("eurodepositi").Value < 0 Then
                    rrcd11("europrelievi").Value = rrcd11("eurodepositi").Value * -1
                    rrcd11("eurodepositi").Value = 0
                End If
                If rrcd11("importoprelievi").Value < 0 Then
                    rrcd11("importodepositi").Value = rrcd11("importoprelievi").Value * -1
                    rrcd11("importoprelievi").Value = 0
                End If
                If rrcd11("importodepositi").Value < 0 Then
                    rrcd11("importoprelievi").Value = rrcd11("importodepositi").Value * -1
                    rrcd11("importodepositi").Value = 0
                End If
                rrcd11("definito").Value = 0 'Al momento non sapp se è il good
                rrcd11("Spunta").Value = 0
                rrcd11("Correzione").Value = 0
                rrcd11("importodepositi").Value = Math.Round(rrcd11("importodepositi").Value, 2)
                rrcd11("importoprelievi").Value = Math.Round(rrcd11("importoprelievi").Value, 2)


                rrcd11("eurodepositi").Value = Math.Round(rrcd11("eurodepositi").Value, 2)
                rrcd11("europrelievi").Value = Math.Round(rrcd11("europrelievi").Value, 2)

                ' The Loco columns always repeat the rounded euro amounts.
                rrcd11("DareBLoco").Value = Math.Round(rrcd11("eurodepositi").Value, 2)
                rrcd11("AvereBLoco").Value = Math.Round(rrcd11("europrelievi").Value, 2)

                If IsNt(rrcd11("Description").Value) Then rrcd11("Description").Value = "A"

                If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfers Or DataGrid2.Rows(C_rig).Cells("IdContoCP").Value = F_ContoTransfers Then
                    rrcd11("definito").Value = 1
                End If
                rrcd11("definito").Value = 1
                rrcd11("Correzione").Value = 0
                On Error Resume Next
                rrcd11("DValuta").Value = 0
                rrcd11("AValuta").Value = 0
                '.......... Era euro
                If rrcd11("IdValuta").Value = 1001 Then
                    rrcd11("importodepositi").Value = rrcd11("eurodepositi").Value
                    rrcd11("importoprelievi").Value = rrcd11("europrelievi").Value
                End If
                rrcd11("DValuta").Value = 0
                rrcd11("AValuta").Value = 0
                rrcd11("DareRendiconto").Value = 0
                rrcd11("AvereRendiconto").Value = 0

                ' The ISO code comes from the report currency of the project, not from the row's
                ' own currency. The exchange rate is stored as 1.
                rrcd11("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd11("idprogettorendiconto").Value))

                rrcd11("TassoCambio").Value = 1

                Cn_rrcd1Update(rrcd11)
            End If

            ' The credit entry posts to the counter-account. Its reference also carries the
            ' contact name and the check number, when present.
            If Not IsNt(DataGrid2.Rows(C_rig).Cells("avere").Value) Then
                rrcd11.AddNew()
                rrcd11("idsede").Value = Id_SedeGlobale

                rrcd11("NumeroTransazione").Value = iii
                rrcd11("ref_nr").Value = DataGrid2.Rows(C_rig).Cells("ref_nr").Value
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("nomecontatto").Value) Then rrcd11("ref_nr").Value = rrcd11("ref_nr").Value & " " & DataGrid2.Rows(C_rig).Cells("nomecontatto").Value
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("Checks").Value) Then rrcd11("ref_nr").Value = rrcd11("ref_nr").Value & " Chk " & DataGrid2.Rows(C_rig).Cells("Checks").Value
                rrcd11("dataTransazione").Value = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
                If Not IsNt(DataGrid2.Rows(C_rig).Cells("DataReport").Value) Then
                    rrcd11("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataReport").Value
                Else
                    rrcd11("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value
                End If
                rrcd11("DataFattura").Value = DataGrid2.Rows(C_rig).Cells("DataDoc").Value


                rrcd11("idconto").Value = DataGrid2.Rows(C_rig).Cells("IdContoCP").Value
                rrcd11("idContatto").Value = 0
                If F_UsaBadge(rrcd11("IdContoCP").Value) Then
                    If Not IsNt(DataGrid2.Rows(C_rig).Cells("Badge").Value) Then
                        rrcd11("Badge").Value = F_Badge(DataGrid2.Rows(C_rig).Cells("idContattocp").Value)
                    End If
                    rrcd11("idconto").Value = DataGrid2.Rows(C_rig).Cells("IdContoCP").Value
                    rrcd11("idContatto").Value = 0
                ElseIf Not IsNt(DataGrid2.Rows(C_rig).Cells("idContattoCp").Value) And F_ContoDebitoAanagrafica(DataGrid2.Rows(C_rig).Cells("IdContoCP").Value) Then
                    rrcd11("idContatto").Value = DataGrid2.Rows(C_rig).Cells("idContattoCp").Value
                    rrcd11("idconto").Value = IdContoRiLeggi(DataGrid2.Rows(C_rig).Cells("idContattoCp").Value)
                End If
                rrcd11("IdGruppo").Value = Conto_Collegato(rrcd11("idconto").Value)
                rrcd11("idprogetto").Value = Progetto_Collegato(rrcd11("idconto").Value)

                rrcd11("idprogettorendiconto").Value = DataGrid2.Rows(C_rig).Cells("idprogetto").Value

                rrcd11("idsedecompetenza").Value = Sede_progetto(rrcd11("idprogettorendiconto").Value)
                If rrcd11("idprogettorendiconto").Value = 10000001 Then rrcd11("idsedecompetenza").Value = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value

                If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
                    rrcd11("idsedeamm").Value = rrcd11("idsedecompetenza").Value
                Else
                    rrcd11("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
                End If
                If IsNt(DataGrid2.Rows(C_rig).Cells("idsedeamm").Value) Then
                    rrcd11("idsedeamm").Value = rrcd11("idsedecompetenza").Value
                Else
                    rrcd11("idsedeamm").Value = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
                End If


                rrcd11("Description").Value = Trim(Mid(DataGrid2.Rows(C_rig).Cells("Description").Value, 1, 60))
                rrcd11("IdValuta").Value = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
                rrcd11("IdPrevidenza").Value = 0
                rrcd11("idPagamento").Value = 0
                rrcd11("importodepositi").Value = 0
                rrcd11("importoprelievi").Value = 0
                rrcd11("eurodepositi").Value = 0
                rrcd11("europrelievi").Value = 0


                ' Credit amounts are not rounded on input. They are rounded after the sign swap
                ' below.
                rrcd11("importoprelievi").Value = DataGrid2.Rows(C_rig).Cells("avere").Value
                rrcd11("europrelievi").Value = DataGrid2.Rows(C_rig).Cells("avereE").Value

                If rrcd11("europrelievi").Value < 0 Then
                    rrcd11("eurodepositi").Value = rrcd11("europrelievi").Value * -1
                    rrcd11("europrelievi").Value = 0
                End If
                If rrcd11("eurodepositi").Value < 0 Then
                    rrcd11("europrelievi").Value = rrcd11("eurodepositi").Value * -1
                    rrcd11("eurodepositi").Value = 0
                End If
                If rrcd11("importoprelievi").Value < 0 Then
                    rrcd11("importodepositi").Value = rrcd11("importoprelievi").Value * -1
                    rrcd11("importoprelievi").Value = 0
                End If
                If rrcd11("importodepositi").Value < 0 Then
                    rrcd11("importoprelievi").Value = rrcd11("importodepositi").Value * -1
                    rrcd11("importodepositi").Value = 0
                End If

                rrcd11("importodepositi").Value = Math.Round(rrcd11("importodepositi").Value, 2)
                rrcd11("importoprelievi").Value = Math.Round(rrcd11("importoprelievi").Value, 2)


                rrcd11("eurodepositi").Value = Math.Round(rrcd11("eurodepositi").Value, 2)
                rrcd11("europrelievi").Value = Math.Round(rrcd11("europrelievi").Value, 2)

                rrcd11("DareBLoco").Value = Math.Round(rrcd11("eurodepositi").Value, 2)
                rrcd11("AvereBLoco").Value = Math.Round(rrcd11("europrelievi").Value, 2)

                If IsNt(rrcd11("Description").Value) Then rrcd11("Description").Value = "A"

                rrcd11("definito").Value = 1
                rrcd11("Spunta").Value = 0
                rrcd11("Correzione").Value = 0


                If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfers Or DataGrid2.Rows(C_rig).Cells("IdContoCP").Value = F_ContoTransfers Then
                    rrcd11("definito").Value = 1
                End If
                On Error Resume Next
                rrcd11("DValuta").Value = 0
                rrcd11("AValuta").Value = 0
                If rrcd11("IdValuta").Value = 1001 Then
                    rrcd11("importodepositi").Value = rrcd11("eurodepositi").Value
                    rrcd11("importoprelievi").Value = rrcd11("europrelievi").Value
                End If
                rrcd11("DValuta").Value = 0
                rrcd11("AValuta").Value = 0
                rrcd11("DareRendiconto").Value = 0
                rrcd11("AvereRendiconto").Value = 0

                rrcd11("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd11("idprogettorendiconto").Value))

                rrcd11("TassoCambio").Value = 1

                Cn_rrcd1Update(rrcd11)

            End If
            ' The staging row is deleted only after both of its entries have been written. A row
            ' that passes every check is deleted even when Dare and Avere are both empty.
            cn.Execute("delete from ImportaDaXlsMe" & NomePc & " where IDAutonumber = " & DataGrid2.Rows(C_rig).Cells("IDAutonumber").Value)
bs:
            ' Skipped rows still advance the bar, and the value is capped at Maximum so rounding
            ' of the step cannot overflow it.
            If Passi <> 1 Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum
                End If
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            C_rig = C_rig + 1
        End While
    ' After reloading, the grid shows only the rows that were not imported.
    Call Ridimensiona()
    rrcd11.Close()

  
    ' The first to last transaction numbers of this run are passed on for the site.
    Call P_AggiornaLocoSerie(PrimoNumero, LastRcdNumber, Identificasede.Id_SedeGlobale)


    MsgBox("Record number between " & PrimoNumero & "and " & LastRcdNumber)
Bl:
        Call Close_rrcd()
    Exit Sub
rr:
    MsgBox("Data are not completed, pls modify Xls File")

    Call Close_rrcd()
    Exit Sub


  End Sub
 
    ''' <summary>
    ''' Rows still in the grid, meaning the rows not imported, are pasted into a worksheet and saved
    ''' as ErroriImportazione.
    ''' </summary>
    Private Sub ContabilizzaPdSedeValEuro_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim NomeFileExcel, NomeSheet As String

        If DataGrid2 Is Nothing Then Exit Sub

        ' Nothing is exported after a complete import.
        If Not DataGrid2.Rows.Count > 0 Then Exit Sub

        NomeFileExcel = NomeFolderTemp & "\ExpForm.xlsx"

        GetExcel(NomeFileExcel)
        MyXl.Application.Visible = True

        NomeSheet = "ExpForm"
        FocusSheet(NomeSheet)
        On Error Resume Next
        DataGrid2.SelectAll()
        ' The clipboard contents are replaced by the grid rows.
        Clipboard.SetDataObject(DataGrid2.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.EntireColumn.AutoFit()
        NomeFileExcel = "ErroriImportazione"
        SalvaXls(NomeFileExcel)
    End Sub

    ''' <summary>
    ''' Shows the utilities screen again once this screen has closed.
    ''' </summary>
    Private Sub ContabilizzaPdSedeValEuro_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Avvio_utilities.Visible = True
    End Sub
End Class
