' Shared helpers used by the forms to fill controls from the database. The combo box loaders call
' Apri_Cs, run a query on the shared SqlConnection cs into a fresh DataTable and bind it as
' DataSource with one display column and one value column. They then close cs and clear the
' selection; CaricaDGridView does the same for a DataGridView and adds filter headers. The
' CaricaValore family and the F_Max functions instead build a one-column SELECT from the table,
' column and key names passed in. They read the first field of the first row through the ADODB
' connection cn, or a connection of their own, and return "" or 0 when there is nothing. Error
' handling differs from function to function: silent skipping, message boxes or re-raising.
Imports System.Data.SqlClient

Module CaricaValoriControlli

    ''' <summary>
    ''' Dove is late bound, so any control or form with a Cursor property can be passed;
    ''' CmdStop_Click puts the default cursor back.
    ''' </summary>
    Public Sub CmdPlay_Click(Dove)

        Dove.Cursor = Cursors.WaitCursor

    End Sub

    Public Sub CmdStop_Click(Dove)

        Dove.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Gives the index of the column whose Name equals Chiave. When no column matches, or when IsNt
    ''' holds for the row count, the result is Nothing, which as an Integer is 0.
    ''' </summary>
    Public Function TrovaColonnaNome(Grid As Object, Chiave As String) As Integer
        On Error Resume Next

        TrovaColonnaNome = Nothing
        If IsNt(Grid.Rows.Count) Then Exit Function

        ' The function result itself is the loop variable, so GoTo Uscita returns the matching
        ' index. If the loop runs out it ends at ColumnCount, for example 3 for three columns, and
        ' the next line sets it back to 0.
        For TrovaColonnaNome = 0 To Grid.ColumnCount - 1
            If Grid.Columns(TrovaColonnaNome).Name = Chiave Then
                GoTo Uscita
            End If
        Next TrovaColonnaNome
        TrovaColonnaNome = Nothing
Uscita:

    End Function
    ''' <summary>
    ''' Returns the opposite of the current row's check cell in column Colonna as an Integer, where
    ''' True becomes -1: a ticked cell gives 0 and an unticked one gives -1. If the cell cannot be
    ''' read as a Boolean, C keeps its initial False and the result is also -1.
    ''' </summary>
    Public Function ControllaCheckCell(Grid As Object, Colonna As Integer) As Integer


        On Error Resume Next
        Dim C As Boolean
        ControllaCheckCell = Nothing
        If IsNt(Grid.Rows.Count) Then Exit Function
        C = Grid.Rows(Grid.CurrentRow.Index).Cells(Colonna).Value
        If Not C Then
            C = True
        Else
            C = False
        End If
        ControllaCheckCell = C


    End Function
    ''' <summary>
    ''' Fills Grid from query S run on cs. Comm is passed ByVal, so the command created and disposed
    ''' here is not handed back to the caller.
    ''' </summary>
    Public Sub CaricaDGridView(ByVal Grid As DataGridView, ByVal S As String, ByVal El1 As DataTable, ByVal Comm As SqlClient.SqlCommand)

        ' Apri_Cs comes first because the command below is created on cs and executed at once; cs
        ' is closed again once the grid is bound.
        Apri_Cs()

        Dim Tabella As New DataTable()
        Comm = cs.CreateCommand
        '*** S = make an attempt to execute this string
        Comm.CommandText = S
        Tabella.Clear()
        ' There is no error handler, so a failing query raises to the caller before the grid's
        ' data source changes.
        Tabella.Load(Comm.ExecuteReader())
        Comm.Dispose()

        'Creazione di origine Dati per la Grid
        Grid.InitializeLifetimeService()
        ' Passing Nothing as the data member binds the table's own rows.
        Dim BS As New BindingSource(Tabella, Nothing)
        ' ReadOnly is lifted while the data source changes and set again at the end, so the user
        ' cannot edit cells.
        Grid.ReadOnly = False
        Grid.DataSource = BS


        If Not Grid.DataSource Is Nothing Then
            ' Each column gets a new header cell that wraps its existing one, which is why this
            ' runs after binding has created the columns.
            For Each Col As DataGridViewColumn In Grid.Columns
                'autofilter
                Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
                Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        cs.Close()
        Grid.ReadOnly = True


    End Sub
    ''' <summary>
    ''' The general form of the combo loaders below: any query, with NomeDes shown and NomeId as
    ''' SelectedValue.
    ''' </summary>
    Public Sub CaricaCB(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String)
        On Error Resume Next

        Apri_Cs()

        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S_Query, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        ' From here a failure jumps to fine, skipping the binding, the closing of cs and the
        ' selection reset.
        On Error GoTo fine
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        ' DataSource is set before DisplayMember and ValueMember, the same order every loader in
        ' this module follows.
        Combo.DataSource = Tabella
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId
        cs.Close()
        ' Binding a list selects its first item; -1 clears that, so nothing is picked until the
        ' user chooses.
        Combo.SelectedIndex = -1
        Exit Sub
fine:
    End Sub

    Public Sub CaricaCBPagamento(ByVal Combo)
        ' Under Resume Next a failing query is skipped and the combo ends up bound to an empty
        ' table.
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by Descrizione"

        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "IdPagamento"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Aperto limits the list to projects whose chiuso is 0 or NULL; otherwise every project is
    ''' listed. The parts are joined with vbCrLf, which SQL Server reads as white space.
    ''' </summary>
    Public Sub CaricaCBProject(ByVal Combo As Object, ByVal Aperto As Boolean)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT ID, titolobreve FROM  progetti  "
        If Aperto Then
            S = S & vbCrLf & " where (chiuso =0 or chiuso is null)"
        End If
        S = S & vbCrLf & " ORDER by titolobreve"

        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "titolobreve"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Lists the accounts of project C_Progetto, with IDConto as value. With Alfa the name is shown
    ''' alone, otherwise it is prefixed by ContoReport; Hq also takes accounts with idprogetto
    ''' 10000001. For C_Progetto 5, Hq True and Alfa False the query reads "SELECT IDconto,
    ''' ContoReport+' ' + Nomeconto as NomeConto FROM Conti where idprogetto = 5 OR idprogetto =
    ''' 10000001 ORDER by NomeConto".
    ''' </summary>
    Public Sub CaricaCBBLines(ByVal Combo As Object, ByVal C_Progetto As Double, ByVal Hq As Boolean, ByVal Alfa As Boolean)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT IDconto  "
        If Alfa = True Then
            S = S & vbCrLf & ", Nomeconto"
        Else
            ' Under SQL Server's default NULL concatenation, a NULL ContoReport makes the whole
            ' NomeConto NULL, so that account shows blank.
            S = S & vbCrLf & ", ContoReport+' ' + Nomeconto as NomeConto"
        End If
        S = S & vbCrLf & " FROM Conti"
        S = S & vbCrLf & " where idprogetto = " & C_Progetto
        If Hq = True Then S = S & vbCrLf & " OR idprogetto = 10000001"
        S = S & vbCrLf & " ORDER by NomeConto"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "NomeConto"
        Combo.ValueMember = "IDConto"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBGCoge(ByVal Combo As Object, ByVal Alfa As Boolean)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT IDGruppo  "
        ' Both branches alias the text as NomeConto, so DisplayMember and the ORDER BY stay the
        ' same whatever Alfa is.
        If Alfa = True Then
            S = S & vbCrLf & ", Dettagli as Nomeconto"
        Else
            S = S & vbCrLf & ", BudgetItem +' ' + Dettagli as NomeConto"
        End If
        S = S & vbCrLf & " FROM Gruppicoge"
        S = S & vbCrLf & " ORDER by NomeConto"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "NomeConto"
        Combo.ValueMember = "IDGruppo"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBSedi(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT IDSede, Città FROM  elencosedi  "
        S = S & vbCrLf & " ORDER by Città"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Città"
        Combo.ValueMember = "IDSede"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBStati(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT     IdStato, DescStato FROM    stati ORDER BY DescStato  "
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "DescStato"
        Combo.ValueMember = "IdStato"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBValute(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "SELECT ID, Descrizione FROM  Valute  "
        S = S & vbCrLf & " ORDER by Descrizione"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' The query text comes from StringaCaricaValute, so C_sede decides between all currencies and
    ''' those of one office.
    ''' </summary>
    Public Sub CaricaCBValuteLoco(ByVal Combo As Object, ByVal C_sede As Double)
        On Error Resume Next

        Apri_Cs()

        Dim S As String = StringaCaricaValute(C_sede)


        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Descrizione"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBDonatore(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        ' The CASE adds Nome only when it is not NULL, so a donor with just a surname still gets a
        ' name instead of NULL.
        S = "Select idautonumber as ID, CASE WHEN NOT Nome IS NULL THEN Nome + ' ' + Cognome ELSE Cognome END AS Nome from donatori order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBContatti(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBBadge(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        ' Badge is appended to the company name; under SQL Server's default NULL concatenation a
        ' contact with no Badge shows as a blank entry.
        S = "Select idContatto as ID, NomeSocietà +' ' + Badge AS Nome from Contatti order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBBeneficiari(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        ' Same shape as CaricaCBContatti, limited by idtipoanagrafica; the Contatti loaders that
        ' follow differ only in this filter.
        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 13 order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBDonor(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 6 order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBClienti(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 1 OR idtipoanagrafica = 9) order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBCreditori(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        ' These codes include those of CaricaCBStaff (3, 4, 5) and CaricaCBSoci (10), so those
        ' contacts also appear among creditors.
        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 2 OR idtipoanagrafica = 10 OR idtipoanagrafica = 3 OR idtipoanagrafica = 4 OR idtipoanagrafica = 5 )order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBStaff(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 4 OR idtipoanagrafica = 5 OR idtipoanagrafica = 3) order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBSoci(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where (idtipoanagrafica = 10) order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBSADAperti(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        ' Reads DonazoniAperte rather than Contatti and shows its Beneficiari column.
        S = "Select IdAutonumber as ID, Beneficiari AS Nome from DonazoniAperte  order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBSponsor(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 18 order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    Public Sub CaricaCBLocalStaff(ByVal Combo)
        On Error Resume Next

        Apri_Cs()

        Dim S As String

        S = "Select idContatto as ID, NomeSocietà AS Nome from Contatti where idtipoanagrafica = 7 order by nome"
        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = "Nome"
        Combo.ValueMember = "ID"
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Loads a combo from database NomeDbT. The shared cs is closed and replaced by a new
    ''' SqlConnection built from StringaApCs() plus that database name. After the call, cs is a
    ''' closed connection to NomeDbT rather than to its former database.
    ''' </summary>
    Public Sub CaricaCBT(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String, ByVal NomeDbT As String)
        On Error Resume Next

        Dim cnn As New ADODB.Connection


        If cs IsNot Nothing Then cs.Close()
        Dim St As String = StringaApCs() & ";database=" & NomeDbT

        cs = New SqlConnection(St)
        cs.Open()


        Dim Tabella As New DataTable()
        Tabella = New DataTable()
        Dim cmd2 As New SqlCommand(S_Query, cs) '    oppure   sqlConnection 1)
        Dim da1 As New SqlDataAdapter(cmd2)
        Tabella.Clear()
        Tabella.Load(cmd2.ExecuteReader())
        Combo.DataSource = Tabella
        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId
        cs.Close()
        Combo.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Returns, as text, the first field of the first row of "select NomeCampo from Sorgente Where
    ''' Codice = Campo" on cn. It returns "" when there is no row, when the field is NULL, or when
    ''' an argument fails IsNt. All four values are pasted into the SQL unquoted, so Campo must be a
    ''' number or carry its own quotes.
    ''' </summary>
    Public Function CaricaValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Object) As String

        CaricaValore = ""
        ' Campo is ByRef, so when IsNt holds, the caller's own variable is set to 0 before the
        ' lookup.
        If IsNt(Campo) Then Campo = 0
        Err.Clear()
        If IsNt(Campo) Then Exit Function
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        If IsNt(Codice) Then Exit Function
        Dim rs As New ADODB.Recordset
        ' For example, Sorgente "Stati", NomeCampo "Descstato", Codice "idstato" and Campo 3 give
        ' " select Descstato from Stati Where idstato = 3".
        Dim s As String = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        With rs
            ' From here an error shows its description in a message box and the function returns
            ' "".
            On Error GoTo CaricaValore

            '-----------------------------
            .Open(s, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then CaricaValore = .Fields(0).Value
            End If
            .Close()
        End With
        Exit Function
CaricaValore:
        MsgBox(Err.Description)
        Resume FineCaricaValore
FineCaricaValore:
        Exit Function
    End Function
    ''' <summary>
    ''' Same lookup as CaricaValore, but on a connection of its own to database NomeDbT; Campo is
    ''' not reset to 0 here.
    ''' </summary>
    Public Function CaricaValoreDBTemp(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Object, ByVal NomeDbT As String) As String
        CaricaValoreDBTemp = ""
        Dim cn0 As New ADODB.Connection
        Err.Clear()
        If IsNt(Campo) Then Exit Function
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        If IsNt(Codice) Then Exit Function
        ' The connection string is ConnServer followed directly by "DATABase=", so ConnServer must
        ' end with its own separator. No handler is active yet, so a failed open raises to the
        ' caller.
        cn0.Open(ConnServer & "DATABase=" & NomeDbT)
        Dim rs As New ADODB.Recordset
        Dim s As String = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        With rs
            On Error GoTo CaricaValoreDBTemp

            '-----------------------------
            .Open(s, cn0, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then CaricaValoreDBTemp = .Fields(0).Value
            End If
            .Close()
        End With
        cn0.Close()
        Exit Function
CaricaValoreDBTemp:
        MsgBox(Err.Description)
        Resume FineCaricaValoreDBTemp
FineCaricaValoreDBTemp:
        ' The error path also closes cn0, with any error from the close ignored.
        On Error Resume Next
        cn0.Close()
        Exit Function
    End Function
    ''' <summary>
    ''' Campo is a Double and is not checked with IsNt, so a key of 0 is looked up like any other.
    ''' </summary>
    Public Function CaricaValoreZero(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Double) As String

        CaricaValoreZero = ""

        Err.Clear()
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        If IsNt(Codice) Then Exit Function
        Dim rs As New ADODB.Recordset
        Dim s As String = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        With rs
            On Error GoTo CaricaValoreZero

            '-----------------------------
            .Open(s, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then CaricaValoreZero = .Fields(0).Value
            End If
            .Close()
        End With
        Exit Function
CaricaValoreZero:
        ' Errors give no message: Resume Next carries on after the failing statement, and the
        ' result stays "" unless a value was already read.
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Matches Codice with LIKE against Campo after Controlla_Likestringa, wrapped in single
    ''' quotes. The query has no ORDER BY, so with several matching rows the server decides which
    ''' one comes back first.
    ''' </summary>
    Public Function CaricaLikeValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As String) As String

        CaricaLikeValore = ""
        Err.Clear()
        If IsNt(Campo) Then Exit Function
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        If IsNt(Codice) Then Exit Function
        Dim rs As New ADODB.Recordset
        Dim s As String = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice _
            & " like '" & Controlla_Likestringa(Campo) & "'"
        With rs
            On Error GoTo CaricaLikeValore

            '-----------------------------
            .Open(s, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then CaricaLikeValore = .Fields(0).Value
            End If
            .Close()
        End With
        Exit Function
CaricaLikeValore:
        MsgBox(Err.Description)
        Resume FineCaricaLikeValore
FineCaricaLikeValore:
        Exit Function
    End Function
    ''' <summary>
    ''' Returns MAX(NomeCampo) over the whole of Sorgente. It returns 0 when the table is empty,
    ''' because MAX then gives NULL, or when an argument fails IsNt.
    ''' </summary>
    Public Function F_MaxN(ByRef Sorgente As String, ByRef NomeCampo As String) As Integer

        F_MaxN = 0

        Err.Clear()
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        Dim rs As New ADODB.Recordset
        Dim s As String = " select max(" & NomeCampo & ") as Massimo from " & Sorgente
        With rs
            On Error GoTo F_MaxN

            '-----------------------------
            .Open(s, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then F_MaxN = .Fields(0).Value
            End If
            .Close()
        End With
        Exit Function
F_MaxN:
        ' Unlike the lookups above, errors are raised again to the caller with their number,
        ' source and text; a maximum beyond the Integer range arrives here as an overflow.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Text maximum, ordered by the column's collation, and "" for an empty table. Errors are
    ''' skipped without a message, as in CaricaValoreZero.
    ''' </summary>
    Public Function F_MaxAlfa(ByRef Sorgente As String, ByRef NomeCampo As String) As String

        F_MaxAlfa = ""

        Err.Clear()
        If IsNt(Sorgente) Then Exit Function
        If IsNt(NomeCampo) Then Exit Function
        Dim rs As New ADODB.Recordset
        Dim s As String = " select max(" & NomeCampo & ") as Massimo from " & Sorgente
        With rs
            On Error GoTo F_MaxAlfa

            '-----------------------------
            .Open(s, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields(0).Value) Then F_MaxAlfa = .Fields(0).Value
            End If
            .Close()
        End With
        Exit Function
F_MaxAlfa:
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Builds the currency list query used by CaricaCBValuteLoco. A C_Sede of 0 or 1 lists every
    ''' currency; above 1 the list holds only currencies linked to that office in valuteloco, plus
    ''' id 1001.
    ''' </summary>
    Public Function StringaCaricaValute(Optional ByRef C_Sede As Double = 0) As String

        StringaCaricaValute = "select valute.id, valute.descrizione from "
        If C_Sede > 1 Then
            StringaCaricaValute = StringaCaricaValute & " valute left join valuteloco on valuteloco.id=valute.id"
            StringaCaricaValute = StringaCaricaValute & " where"
            ' The WHERE on valuteloco.idsede drops currencies with no link to this office, apart
            ' from id 1001. GROUP BY merges the rows a currency gets when valuteloco links it more
            ' than once. For C_Sede 3 the query continues "where valuteloco.idsede = 3 or
            ' valute.id = 1001 group by valute.id, valute.descrizione order by
            ' valute.descrizione".
            StringaCaricaValute = StringaCaricaValute & " valuteloco.idsede = " & C_Sede
            StringaCaricaValute = StringaCaricaValute & " or valute.id = 1001"
            StringaCaricaValute = StringaCaricaValute & " group by valute.id, valute.descrizione"
            StringaCaricaValute = StringaCaricaValute & " order by valute.descrizione"
        Else
            StringaCaricaValute = StringaCaricaValute & " valute "
            StringaCaricaValute = StringaCaricaValute & " order by valute.descrizione"
        End If

    End Function

End Module
