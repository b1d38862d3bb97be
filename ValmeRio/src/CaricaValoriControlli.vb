' Helpers that run SQL queries and push the results into Windows Forms controls, or return a
' single looked-up value. The combo loaders open a shared connection (cs, or cs1, cs2, cs3, cs6)
' through the matching Apri_Cs routine, read every row into a fresh DataTable, and bind it with
' the display and value columns. They then close the connection and clear the selection.
' CaricaDGridView does the same for a grid and adds filter headers and a fixed font. The value
' functions build a SELECT by concatenation, open an ADODB Recordset on cn (or a private
' connection) and return the first field of the first row, falling back to "" or 0. CmdPlay_Click
' and CmdStop_Click are meant to bracket long work by switching the wait cursor on and off.
Imports System.Data.SqlClient
Imports ADODB


Module CaricaValoriControlli
    ''' <summary>
    ''' Dove is late-bound, so any object exposing a Cursor property is accepted. Pair this with
    ''' CmdStop_Click after the work, or the wait cursor stays on.
    ''' </summary>
    Public Sub CmdPlay_Click(ByVal Dove As Object)
        Dove.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
    ''' <summary>
    ''' Restores the default cursor set aside by CmdPlay_Click.
    ''' </summary>
    Public Sub CmdStop_Click(ByVal Dove As Object)
        Dove.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the index of the first column whose Name equals Chiave exactly. If no column
    ''' matches, the For loop runs to completion and J ends one past the last index. For example,
    ''' with columns A, B and C, "B" gives 1 and "Z" gives 3. Callers must therefore check the
    ''' result against ColumnCount.
    ''' </summary>
    Public Function TrovaColonnaNome(ByVal Grid As Object, ByVal Chiave As String) As Integer
        On Error Resume Next
        Dim J As Integer
        Dim Apici As Integer

        ' When IsNt is True for the row count, the function leaves early with the Integer default
        ' 0, which cannot be told apart from a match on the first column.
        If IsNt(Grid.Rows.Count) = True Then
            Exit Function
        End If
        ' Apici is the last valid column index. With zero columns it is -1, the loop body never
        ' runs, and the result is 0.
        Apici = Grid.ColumnCount - 1
        For J = 0 To Apici

            If Grid.Columns(J).Name = Chiave Then
                Exit For
            End If
        Next J
        TrovaColonnaNome = J

    End Function
    ''' <summary>
    ''' Returns the opposite of the check cell's current value in the current row, converted to
    ''' Integer by VB rules. A checked cell gives 0 (False), an unchecked one gives -1 (True).
    ''' </summary>
    Public Function ControllaCheckCell(ByVal Grid As Object, ByVal Colonna As Integer) As Integer
        Dim RiCheck As Boolean
        Dim Checkeadd As Object
        On Error Resume Next
        If IsNt(Grid.Rows.Count) = True Then
            Exit Function
        End If


        ' Under On Error Resume Next, a missing current row or a bad column index makes this
        ' statement and the next one be skipped. In that case RiCheck stays False, so the function
        ' returns -1.
        Checkeadd = Grid.Rows(Grid.CurrentRow.Index).Cells(Colonna)
        RiCheck = Checkeadd.Value

        ' The flip is the whole purpose: the result is the state the cell will take after a click,
        ' not the state it has now.
        If RiCheck = False Then
            RiCheck = True
        Else
            RiCheck = False
        End If

        ControllaCheckCell = RiCheck

    End Function
    ''' <summary>
    ''' Comm is ByVal and is immediately replaced with a command created on cs, so whatever the
    ''' caller passes is never used and the caller's variable is not changed. Apri_Cs must run first
    ''' because CreateCommand and ExecuteReader use cs.
    ''' </summary>
    Public Sub CaricaDGridView(ByVal Grid As System.Windows.Forms.DataGridView, ByVal S As String, ByVal Comm As SqlCommand)
        Apri_Cs()
        Dim DT As New DataTable
        Comm = cs.CreateCommand
        Comm.CommandText = S
        DT.Clear()
        ' DataTable.Load consumes the whole reader, so the command can be disposed straight after
        ' without losing rows.
        DT.Load(Comm.ExecuteReader)
        Comm.Dispose()
        Grid.InitializeLifetimeService()
        ' Binding through a BindingSource rather than the bare DataTable gives the auto-filter
        ' header cells a source they can filter.
        Dim ctlBindingSource As New BindingSource(DT, Nothing)

        ' The grid is made writable while binding and header replacement happen, then locked again
        ' at the end, so users always get a read-only view.
        Grid.ReadOnly = False

        Grid.DataSource = ctlBindingSource
        If Grid.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In Grid.Columns
                ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell that is
                ' built from the old header, so every column gets a filter drop-down.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                ' The font size is given in pixels (GraphicsUnit.Pixel), not points, so 10.2 means
                ' 10.2 screen pixels.
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        ' Cs_close receives the already disposed command along with cs. The grid keeps its data
        ' after the close because the DataTable holds the rows in memory.
        Cs_close(cs, Comm)
        Grid.ReadOnly = True
    End Sub
    ''' <summary>
    ''' Runs Stringa on cs after Apri_Cs and returns all rows as a DataTable. The Using blocks
    ''' dispose the command and adapter as Return leaves them, but the table is already fully
    ''' loaded. The connection itself is not closed here.
    ''' </summary>
    Public Function GetData(ByVal Stringa As String) As DataTable
        Apri_Cs()
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Using Comm As New SqlCommand(Stringa, cs)
            Using dataAdapter As New SqlDataAdapter()
                Tabella.Clear()
                Tabella.Load(Comm.ExecuteReader)
                Return Tabella
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Generic combo loader for an arbitrary query on cs. NomeDes and NomeId must name columns
    ''' returned by S_Query. CaricaCB1, CaricaCB2, CaricaCB3 and CaricaCB6 follow the same steps on
    ''' cs1, cs2, cs3 and cs6 respectively.
    ''' </summary>
    Public Sub CaricaCB(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        ' Only the setup lines run under Resume Next. From the On Error GoTo below, any failure
        ' shows a message and logs the query instead of being silently skipped.
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs)

        On Error GoTo Fine
        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        ' This variant closes cs directly, while the numbered variants call Cs_close with the
        ' command.
        cs.Close()

        ' Binding a DataSource normally selects the first row. Setting -1 leaves the combo empty
        ' so that no value is picked without the user choosing one.
        Combo.SelectedIndex = -1

        Exit Sub
' Handles load errors by showing the message and passing the query to SalvaInTxtComando. Resume
' Next then continues after the failing statement. If ExecuteReader failed, the combo is still
' bound to the empty table, the connection is still closed and the selection is still cleared. The
' handler stays active for any later error.
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(S_Query)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same as CaricaCB but opens and queries cs1 and releases it through Cs_close.
    ''' </summary>
    Public Sub CaricaCB1(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        On Error Resume Next
        Apri_Cs1()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs1)

        On Error GoTo Fine
        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        Cs_close(cs1, sqlTCommand)

        Combo.SelectedIndex = -1

        Exit Sub
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(S_Query)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same as CaricaCB but on cs2, released through Cs_close.
    ''' </summary>
    Public Sub CaricaCB2(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        On Error Resume Next
        Apri_Cs2()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs2)

        On Error GoTo Fine
        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        Cs_close(cs2, sqlTCommand)
        Combo.SelectedIndex = -1

        Exit Sub
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(S_Query)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same as CaricaCB but on cs3, released through Cs_close.
    ''' </summary>
    Public Sub CaricaCB3(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        On Error Resume Next
        Apri_Cs3()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs3)

        On Error GoTo Fine
        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        Cs_close(cs3, sqlTCommand)

        Combo.SelectedIndex = -1

        Exit Sub
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(S_Query)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same as CaricaCB but on cs6, released through Cs_close.
    ''' </summary>
    Public Sub CaricaCB6(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        On Error Resume Next
        Apri_Cs6()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs6)

        On Error GoTo Fine
        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        Cs_close(cs6, sqlTCommand)

        Combo.SelectedIndex = -1

        Exit Sub
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(S_Query)
        Resume Next
    End Sub
    ''' <summary>
    ''' Fills a combo with payment conditions sorted by description, using IDPagamento as the value.
    ''' </summary>
    Public Sub CaricaCBPagamento(ByVal Combo As Object)
        ' This loader and the fixed-query loaders after it run entirely under On Error Resume
        ' Next. A failing query therefore shows no message: the Load statement is skipped, and the
        ' combo is bound to an empty table.
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by Descrizione"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "IdPagamento"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub


    ''' <summary>
    ''' Lists projects by their short title. When Aperto is True, only projects whose chiuso flag is
    ''' 0 or NULL are listed.
    ''' </summary>
    Public Sub CaricaCBProject(ByVal Combo As Object, ByVal Aperto As Boolean)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT ID, titolobreve FROM  progetti  "
        ' NULL is tested explicitly because chiuso = 0 alone would drop projects whose flag was
        ' never set.
        If Aperto = True Then
            Stringa = Stringa & vbCrLf & " where (chiuso =0 or chiuso is null)"
        End If
        Stringa = Stringa & vbCrLf & " ORDER by titolobreve"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "titolobreve"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists accounts of one project for a combo, with IDconto as the value and NomeConto as the
    ''' display text.
    ''' </summary>
    Public Sub CaricaCBBLines(ByVal Combo As Object, ByVal C_Progetto As Double, ByVal Hq As Boolean, ByVal Alfa As Boolean)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT IDconto  "
        ' Both branches alias the text column as NomeConto so that ORDER BY and DisplayMember work
        ' either way. When Alfa is False, the text is ContoReport, a space, then Nomeconto.
        If Alfa = True Then
            Stringa = Stringa & vbCrLf & ", Nomeconto"
        Else
            Stringa = Stringa & vbCrLf & ", ContoReport+' ' + Nomeconto as NomeConto"
        End If
        Stringa = Stringa & vbCrLf & " FROM Conti"
        ' C_Progetto is concatenated as text. For example, with 5, Hq True and Alfa False, the
        ' query reads: SELECT IDconto, ContoReport+' ' + Nomeconto as NomeConto FROM Conti where
        ' idprogetto = 5 OR idprogetto = 10000001 ORDER by NomeConto.
        Stringa = Stringa & vbCrLf & " where idprogetto = " & C_Progetto
        ' Hq adds the rows of the fixed project id 10000001 to those of C_Progetto.
        If Hq = True Then
            Stringa = Stringa & vbCrLf & " OR idprogetto = 10000001"
        End If
        Stringa = Stringa & vbCrLf & " ORDER by NomeConto"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "NomeConto"
        Combo.ValueMember = "IDConto"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists Gruppicoge rows with IDGruppo as the value. When Alfa is False, BudgetItem is prefixed
    ''' to Dettagli; either way the text is aliased as NomeConto for sorting and display.
    ''' </summary>
    Public Sub CaricaCBGCoge(ByVal Combo As Object, ByVal Alfa As Boolean)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT IDGruppo  "
        If Alfa = True Then
            Stringa = Stringa & vbCrLf & ", Dettagli as Nomeconto"
        Else
            Stringa = Stringa & vbCrLf & ", BudgetItem +' ' + Dettagli as NomeConto"
        End If
        Stringa = Stringa & vbCrLf & " FROM Gruppicoge"
        Stringa = Stringa & vbCrLf & " ORDER by NomeConto"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "NomeConto"
        Combo.ValueMember = "IDGruppo"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Fills a combo with sites (elencosedi) ordered by city name, using IDSede as the value.
    ''' </summary>
    Public Sub CaricaCBSedi(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT IDSede, Città FROM  elencosedi  "
        Stringa = Stringa & vbCrLf & " ORDER by Città"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Città"
        Combo.ValueMember = "IDSede"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Fills a combo with the stati rows, showing DescStato and using IdStato as the value.
    ''' </summary>
    Public Sub CaricaCBStati(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT     IdStato, DescStato FROM    stati ORDER BY DescStato  "

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "DescStato"
        Combo.ValueMember = "IdStato"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Fills a combo with Valute rows on cs, showing Descrizione and using ID as the value.
    ''' </summary>
    Public Sub CaricaCBValute(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT ID, Descrizione FROM  Valute  "
        Stringa = Stringa & vbCrLf & " ORDER by Descrizione"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Same query as CaricaCBValute, but run on cs2 and released through Cs_close.
    ''' </summary>
    Public Sub CaricaCBValute2(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs2()
        Dim Tconn As New SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = "SELECT ID, Descrizione FROM  Valute  "
        Stringa = Stringa & vbCrLf & " ORDER by Descrizione"

        Dim sqlTCommand As New SqlCommand(Stringa, cs2)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "ID"

        Cs_close(cs2, sqlTCommand)

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' The query comes from StringaCaricaValute(C_sede), so it must return columns named ID and
    ''' Descrizione for the display and value members to bind.
    ''' </summary>
    Public Sub CaricaCBValuteLoco(ByVal Combo As Object, ByVal C_sede As Double)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable

        Dim Stringa As String
        Stringa = StringaCaricaValute(C_sede)

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Lists donors with idautonumber as the value.
    ''' </summary>
    Public Sub CaricaCBDonatore(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        ' The CASE avoids a NULL display name: a donor with Nome X and Cognome Y shows "X Y",
        ' while one with no Nome shows just Y.
        Stringa = "Select idautonumber as ID, " & _
            "CASE WHEN NOT Nome IS NULL THEN Nome + ' ' + Cognome ELSE Cognome END AS Nome " & _
            "from donatori " & _
            "order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists every contact not marked closed, by NomeSocietà.
    ''' </summary>
    Public Sub CaricaCBContatti(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        ' NOT Chiuso = 1 is unknown, not true, when Chiuso is NULL. Contacts with no Chiuso value
        ' are therefore left out, unlike the explicit NULL test used in CaricaCBProject.
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti WHERE NOT Chiuso = 1 order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Like CaricaCBContatti, but the display text is NomeSocietà, a space, then Badge.
    ''' </summary>
    Public Sub CaricaCBBadge(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        ' Under SQL Server's default null concatenation, a contact with NULL Badge gets a NULL
        ' Nome, which shows as a blank entry.
        Stringa = "Select idContatto as ID, NomeSocietà +' ' + Badge AS Nome from Contatti WHERE NOT Chiuso = 1  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 13 only.
    ''' </summary>
    Public Sub CaricaCBBeneficiari(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 13 " & _
            " AND NOT Chiuso = 1 order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 6 only.
    ''' </summary>
    Public Sub CaricaCBDonor(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 6 " & _
            " AND NOT Chiuso = 1 order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 1 or 9.
    ''' </summary>
    Public Sub CaricaCBClienti(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 1 OR idtipoanagrafica = 9) " & _
            " AND NOT Chiuso = 1  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic types 2, 3, 4, 5 and 10.
    ''' </summary>
    Public Sub CaricaCBCreditori(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        ' These types overlap CaricaCBStaff (3, 4, 5) and CaricaCBSoci (10). A type 4 contact, for
        ' example, appears both here and in the staff combo.
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 2 OR idtipoanagrafica = 10 OR idtipoanagrafica = 3 OR idtipoanagrafica = 4 OR idtipoanagrafica = 5 ) " & _
            " AND NOT Chiuso = 1  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 3, 4 or 5.
    ''' </summary>
    Public Sub CaricaCBStaff(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 4 OR idtipoanagrafica = 5 OR idtipoanagrafica = 3) " & _
            " AND NOT Chiuso = 1  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 10 only.
    ''' </summary>
    Public Sub CaricaCBSoci(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 10) " & _
            " AND NOT Chiuso = 1  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Lists DonazoniAperte rows, showing Beneficiari and using IdAutonumber as the value. No
    ''' closed filter is applied here.
    ''' </summary>
    Public Sub CaricaCBSADAperti(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select IdAutonumber as ID, Beneficiari AS Nome from DonazoniAperte  order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 18 only.
    ''' </summary>
    Public Sub CaricaCBSponsor(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 18 " & _
            " AND NOT Chiuso = 1 " & _
            " order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists open contacts of anagraphic type 7 only.
    ''' </summary>
    Public Sub CaricaCBLocalStaff(ByVal Combo As Object)
        On Error Resume Next
        Apri_Cs()
        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim Stringa As String
        Stringa = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 7 " & _
            " AND NOT Chiuso = 1 " & _
            " order by nome"

        Dim sqlTCommand As New SqlCommand(Stringa, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Loads a combo from another database, NomeDbT, by rewriting the usual connection string. The
    ''' shared cs is closed and replaced with a new SqlConnection, so after this call cs no longer
    ''' refers to the connection it held before.
    ''' </summary>
    Public Sub CaricaCBT(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String, ByVal NomeDbT As String)
        On Error Resume Next
        Dim cn As New ADODB.Connection
        Dim Server, Destinazione, CnString As String
        ' Closing first keeps the old connection from staying open once the variable is
        ' reassigned.
        If cs Is Nothing = False Then
            cs.Close()
        End If
        CnString = StringaApCs()
        ' Replace swaps every case-sensitive occurrence of Nome_Db's text in the string for
        ' NomeDbT. It is not limited to the database keyword, so any other part of the string
        ' containing the same text is changed too.
        CnString = Replace(CnString, Nome_Db, NomeDbT)

        cs = New SqlConnection(CnString)
        cs.Open()

        Dim Tconn As SqlConnection
        Dim T_Tipologia As New DataTable
        Dim RdrTipologie As SqlDataReader
        T_Tipologia = New DataTable
        Dim sqlTCommand As New SqlCommand(S_Query, cs)

        T_Tipologia.Clear()
        T_Tipologia.Load(sqlTCommand.ExecuteReader)
        Combo.DataSource = T_Tipologia
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId

        cs.Close()

        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Returns the first field of the first row of "select NomeCampo from Sorgente Where Codice =
    ''' Campo" run on cn, or "" when there is no row, the value is NULL, or an error occurs. Campo
    ''' is inserted unquoted, so text keys need their quotes supplied by the caller. For example,
    ''' with Valute, Descrizione, ID and 3, the query is " select Descrizione from Valute Where ID =
    ''' 3".
    ''' </summary>
    Public Function CaricaValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Object) As String
        CaricaValore = ""
        ' Campo is ByRef, so when IsNt is True the caller's variable is overwritten with 0 before
        ' returning "".
        If IsNt(Campo) = True Then
            Campo = 0
            Exit Function
        End If
        Err.Clear()
        If IsNt(Campo) = True Then
            Exit Function
        End If
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        If IsNt(Codice) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        With Rs
            ' The handler is armed only here. Errors earlier in the function reach the caller,
            ' while errors from this point show a message and log the query.
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    CaricaValore = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

' Resume Uscita jumps straight to the end, so the function returns the "" set at the start.
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(Stringa)
        Resume Uscita
Uscita:
    End Function
    ''' <summary>
    ''' Same lookup as CaricaValore, but on a private ADODB connection to database NomeDbT that is
    ''' opened and closed inside the call, leaving cn untouched. Unlike CaricaValore, it does not
    ''' reset Campo when IsNt is True.
    ''' </summary>
    Public Function CaricaValoreDBTemp(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Object, ByVal NomeDbT As String) As String
        CaricaValoreDBTemp = ""
        Dim CnDbTemp As New ADODB.Connection

        Err.Clear()
        If IsNt(Campo) = True Then
            Exit Function
        End If

        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        If IsNt(Codice) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        ' The database keyword is appended directly to ConnServer, so ConnServer must already end
        ' with a separator for the string to parse. This Open runs before the handler is armed, so
        ' a connection failure reaches the caller.
        CnDbTemp.Open(ConnServer & "DATABase=" & NomeDbT)
        With Rs
            On Error GoTo Fine
            .Open(Stringa, CnDbTemp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    CaricaValoreDBTemp = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        CnDbTemp.Close()
        Exit Function

' Resume Next carries on after the failing statement. The remaining statements, including
' CnDbTemp.Close, still run, and each further error shows its own message.
Fine:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Same lookup as CaricaValore, but Campo is a Double with no IsNt check, so 0 is queried as "=
    ''' 0". Every error is ignored without a message, leaving "" or whatever was assigned before the
    ''' failure.
    ''' </summary>
    Public Function CaricaValoreZero(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Double) As String
        CaricaValoreZero = ""
        Err.Clear()
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        If IsNt(Codice) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        With Rs
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    CaricaValoreZero = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

Fine:
        Resume Next
    End Function

    ''' <summary>
    ''' Looks up by LIKE instead of equality. Campo goes through Controlla_Likestringa and is
    ''' wrapped in single quotes, and no wildcards are added here, so the match is only as broad as
    ''' that text allows. Errors show a message and return "".
    ''' </summary>
    Public Function CaricaLikeValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As String) As String
        CaricaLikeValore = ""
        Err.Clear()
        If IsNt(Campo) = True Then
            Exit Function
        End If
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        If IsNt(Codice) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        ' The table has no ORDER BY, so when several rows match, the first row returned is
        ' whichever the server gives first.
        Stringa = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " like " & "'" & Controlla_Likestringa(Campo) & "'"
        With Rs
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    CaricaLikeValore = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

Fine:
        MsgBox(Err.Description)
        Resume Uscita
Uscita:
    End Function
    ''' <summary>
    ''' Like CaricaLikeValore, but wraps the text in % on both sides so any row whose Codice
    ''' contains it matches. For example, if Controlla_Likestringa yields abc, the condition is like
    ''' '%abc%'.
    ''' </summary>
    Public Function CaricaLikeStr(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As String) As String
        CaricaLikeStr = ""
        Err.Clear()
        If IsNt(Campo) = True Then
            Exit Function
        End If
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        If IsNt(Codice) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " like " & "'" & "%" & Controlla_Likestringa(Campo) & "%" & "'"
        With Rs
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    CaricaLikeStr = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

Fine:
        MsgBox(Err.Description)
        Resume Uscita
Uscita:
    End Function
    ''' <summary>
    ''' Returns the largest NomeCampo in Sorgente as Integer, or 0 when the table is empty, because
    ''' MAX then yields one row holding NULL. A fractional maximum is rounded by VB conversion, so
    ''' 2.5 becomes 2.
    ''' </summary>
    Public Function F_MaxN(ByRef Sorgente As String, ByRef NomeCampo As String) As Integer
        F_MaxN = 0
        Err.Clear()
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select max(" & NomeCampo & ") as Massimo from " & Sorgente
        With Rs
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    F_MaxN = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

' Unlike the lookups above, errors are re-raised to the caller, including an overflow when the
' maximum does not fit in Integer.
Fine:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    ''' <summary>
    ''' Returns MAX(NomeCampo) as text, or "" for an empty table or any error. On text columns MAX
    ''' follows collation order, so "9" ranks above "10".
    ''' </summary>
    Public Function F_MaxAlfa(ByRef Sorgente As String, ByRef NomeCampo As String) As String
        F_MaxAlfa = ""
        Err.Clear()
        If IsNt(Sorgente) = True Then
            Exit Function
        End If
        If IsNt(NomeCampo) = True Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset
        Dim Stringa As String

        Stringa = " select max(" & NomeCampo & ") as Massimo from " & Sorgente
        With Rs
            On Error GoTo Fine
            .Open(Stringa, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNt(.Fields(0).Value) = False Then
                    F_MaxAlfa = .Fields(0).Value
                End If
            End If
            .Close()
        End With
        Rs = Nothing
        Exit Function

' Resume Next skips each failing statement silently, so the caller sees only "".
Fine:
        Resume Next
    End Function

End Module
