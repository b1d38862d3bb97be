''' <summary>
''' Lets the user pick a project, links each row of the per-machine staging table tempAics plus
''' NomePc to one of that project's accounts by matching BItem against ContoReport, shows the staged
''' rows in a grid, and copies the linked result columns into ContiRes. Load fills the project combo
''' and the grid. Choosing a project stores its id in C_Progetto and enables Command2. Leaving the
''' combo fills IdConto and the result count, then redraws the grid. Command2 writes to ContiRes,
''' and Command4 drops the staging table and closes. The methods share C_Progetto, the global sql
''' string and the rrcd0/rrcd1 recordsets, and most steps do nothing until C_Progetto is set.
''' </summary>
Public Class ImportAics
    ''' <summary>
    ''' Replaced by a fresh command on each Ridimensiona call and disposed there after reading.
    ''' </summary>
    Private Command02 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Keeps the last grid query so the error path in Ridimensiona can save the exact statement
    ''' that failed.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Id of the chosen project, set only by a committed combo selection; every database step
    ''' checks it with IsNt first.
    ''' </summary>
    Dim C_Progetto As Double
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Keeps fixed margins, e.g. a 1000x700 form gives a 971x550 grid; SetBounds passes height 0
    ''' but only width, X and Y are applied, so the label keeps its height.
    ''' </summary>
    Private Sub ImportAics_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 29
        DataGrid2.Height = Me.Height - 150
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.Width Or BoundsSpecified.X Or BoundsSpecified.Y)
    End Sub

    Private Sub ImportAics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TraduciFormImportAics()

        ' Shows Titolobreve and uses Id as the value of each item.
        CaricaValoriControlli.CaricaCB(DCProgetto, "Select * from progetti where id > 10000001  order by titolobreve", "Titolobreve", "Id")
        On Error Resume Next
        ' Clears the shown text so no project looks chosen; C_Progetto is left as it is.
        DCProgetto.Text = ""
        Ridimensiona()
    End Sub

    Private Sub DCProgetto_KeyUp(sender As Object, e As KeyEventArgs) Handles DCProgetto.KeyUp
        ' F8 without Shift narrows the list to open projects whose short title contains the typed
        ' text.
        If (e.KeyCode = Keys.F8 And e.Shift = False) Then

            sql = "Select id,titolobreve from progetti"

            ' The base query above has no where, so the where branch is the one taken here.
            If InStr(1, sql, "where") Then
                'Esiste ,altre condizioni saranno AND
                sql = sql & vbCrLf & " and "
            Else
                'Non esiste la where
                sql = sql & vbCrLf & " where "
            End If
            ' The typed text is passed through Controlla_Likestringa and wrapped in % for a
            ' substring match, so typing "rio" matches any title containing "rio".
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DCProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaValoriControlli.CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            ' Reloading replaced the items, so the text is reset to the title of the project still
            ' held in C_Progetto; errors are ignored, e.g. before any project is chosen.
            DCProgetto.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", C_Progetto)
            With DCProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 without Shift reloads every project, closed ones included, with no filter.
        If (e.KeyCode = Keys.F9 And e.Shift = False) Then
            sql = "Select id,titolobreve from progetti"


            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaValoriControlli.CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DCProgetto.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", C_Progetto)
            With DCProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DCProgetto_Leave(sender As Object, e As EventArgs) Handles DCProgetto.Leave
        ' Only with a project held: relink accounts, recount results, then redraw the grid.
        If IsNt(C_Progetto) Then Exit Sub
        AggiornaValori()
        On Error Resume Next
        Ridimensiona()
    End Sub

    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCProgetto.SelectionChangeCommitted
        On Error Resume Next
        ' A commit with no value leaves C_Progetto and Command2 unchanged.
        If DCProgetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DCProgetto.SelectedValue
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)
        DCProgetto.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", C_Progetto)
        ' Focus moves to Command2 so the user can start the copy straight away.
        Command2.Enabled = True
        Command2.Focus()
    End Sub

    Private Sub AggiornaValori()

        If IsNt(C_Progetto) Then Exit Sub
        On Error GoTo L0
        ' Every staging row gets the IdConto of the project's account whose ContoReport equals its
        ' BItem; a row with no match gets NULL, which Command2 later skips.
        sql = "UPDATE tempAics" & NomePc & " SET IdConto = " & vbCrLf &
        "(Select idconto from conti WHERE ContoReport =  tempAics" & NomePc & ".BItem" &
        vbCrLf & " And  IdProgetto =  " & C_Progetto & vbCrLf & ") "



        cn.Execute(sql)
        ' Builds one row holding the totals of Res1 to Res20 over the whole staging table.
        sql = " SELECT"
        sql = sql & vbCrLf & " Sum( Res1) AS Res1"
        For i = 2 To 20
            sql = sql & vbCrLf & ", Sum( Res" & i & ") AS Res" & i
        Next
        sql = sql & vbCrLf & " from tempAics" & NomePc
        Dim i1 As Integer = 0
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' Field i holds the total of Res(i+1); i1 ends as the highest column with a positive
            ' total, e.g. positive totals in Res1, Res2 and Res5 give 5, and no positive total
            ' gives 0.
            For i = 0 To 19
                If rrcd0.Fields(i).Value > 0 Then
                    i1 = i + 1
                End If
            Next
        End If
        rrcd0.Close()
        NrRes.Text = i1
        Exit Sub
' After the message, Resume Next goes on with the next statement, so later steps still run after a
' failed one.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        If IsNt(C_Progetto) Then Exit Sub

        ' An error is reported and stops the loop; lines already written stay written.
        On Error GoTo L0

        ' Only rows linked to an account are copied, in BItem order.
        sql = "select * from tempAics" & NomePc & " where not idconto is NULL and not idconto =0 order by bitem"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While Not rrcd0.EOF
            sql = "SELECT * FROM ContiRes "
            ' ContiRes keeps one row per IdConto: an existing row is overwritten, otherwise a new
            ' one is added.
            sql &= vbCrLf & " Where idconto =" & rrcd0.Fields("IdConto").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("res1").Value = rrcd0.Fields("res1").Value
            rrcd1.Fields("res2").Value = rrcd0.Fields("res2").Value
            rrcd1.Fields("res3").Value = rrcd0.Fields("res3").Value
            rrcd1.Fields("res4").Value = rrcd0.Fields("res4").Value
            rrcd1.Fields("res5").Value = rrcd0.Fields("res5").Value
            rrcd1.Fields("res6").Value = rrcd0.Fields("res6").Value
            rrcd1.Fields("res7").Value = rrcd0.Fields("res7").Value
            rrcd1.Fields("res8").Value = rrcd0.Fields("res8").Value
            rrcd1.Fields("res9").Value = rrcd0.Fields("res9").Value
            rrcd1.Fields("res10").Value = rrcd0.Fields("res10").Value
            rrcd1.Fields("res11").Value = rrcd0.Fields("res11").Value
            rrcd1.Fields("res12").Value = rrcd0.Fields("res12").Value
            rrcd1.Fields("res13").Value = rrcd0.Fields("res13").Value
            rrcd1.Fields("res14").Value = rrcd0.Fields("res14").Value
            rrcd1.Fields("res15").Value = rrcd0.Fields("res15").Value
            rrcd1.Fields("res16").Value = rrcd0.Fields("res16").Value
            rrcd1.Fields("res17").Value = rrcd0.Fields("res17").Value
            rrcd1.Fields("res18").Value = rrcd0.Fields("res18").Value
            rrcd1.Fields("res19").Value = rrcd0.Fields("res19").Value
            rrcd1.Fields("res20").Value = rrcd0.Fields("res20").Value
            rrcd1.Fields("OtherRes").Value = rrcd0.Fields("OtherRes").Value
            rrcd1.Fields("IdConto").Value = rrcd0.Fields("IdConto").Value
            ' Stored as a 0/1 flag: NULL or 0 in the staging row gives 0, any other value gives 1.
            rrcd1.Fields("CDiretto").Value = 0
            If Not IsDBNull(rrcd0.Fields("CDiretto").Value) AndAlso rrcd0.Fields("CDiretto").Value <> 0 Then
                rrcd1.Fields("CDiretto").Value = 1
            End If
            rrcd1.Update()
            rrcd1.Close()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        Ridimensiona()
        Exit Sub
' The message is shown and control jumps to L1, which drops the pending edit and closes both
' recordsets with errors ignored, so later Open calls on them do not find them still open.
L0:
        MsgBox(Err.Description)
        Resume L1
L1:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.Close()
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Requeries the staging table joined to Conti and rebinds the grid; AggiornaValori and
    ''' Command2 call it to show their changes.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Apri_Cs runs before cs is used to create the command.
        Apri_Cs()
        On Error GoTo L0
        Dim dt As New DataTable()
        Command02 = cs.CreateCommand()

        sql = " SELECT"
        sql = sql & vbCrLf & " A.Category"
        sql = sql & vbCrLf & "       , A.BItem"
        sql = sql & vbCrLf & " ,Conti.contoreport"
        sql = sql & vbCrLf & "       , A.NomeConto"
        sql = sql & vbCrLf & "       , A.CDirettoA"
        sql = sql & vbCrLf & "       , A.Quant"
        sql = sql & vbCrLf & "       , A.Price"
        sql = sql & vbCrLf & "       , A.Budget"
        sql = sql & vbCrLf & "       , A.Res1"
        sql = sql & vbCrLf & "       , A.Res2"
        sql = sql & vbCrLf & "       , A.Res3"
        sql = sql & vbCrLf & "       , A.Res4"
        sql = sql & vbCrLf & "       , A.Res5"
        sql = sql & vbCrLf & "       , A.Res6"
        sql = sql & vbCrLf & "       , A.Res7"
        sql = sql & vbCrLf & "       , A.Res8"
        sql = sql & vbCrLf & "       , A.Res9"
        sql = sql & vbCrLf & "       , A.Res10"
        sql = sql & vbCrLf & "       , A.Res11"
        sql = sql & vbCrLf & "       , A.Res12"
        sql = sql & vbCrLf & "       , A.Res13"
        sql = sql & vbCrLf & "       , A.Res14"
        sql = sql & vbCrLf & "       , A.Res15"
        sql = sql & vbCrLf & "       , A.Res16"
        sql = sql & vbCrLf & "       , A.Res17"
        sql = sql & vbCrLf & "       , A.Res18"
        sql = sql & vbCrLf & "       , A.Res19"
        sql = sql & vbCrLf & "       , A.Res20"
        sql = sql & vbCrLf & "       , A.OtherRes"
        sql = sql & vbCrLf & " from tempAics" & NomePc & " A "
        ' The left join keeps rows with no linked account; their contoreport column stays empty.
        sql = sql & vbCrLf & "  Left JOIN CONTI on A.IdConto=conti.idconto"
        sql = sql & vbCrLf & " order by bitem"
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        dt.Clear()
        dt.Load(Command02.ExecuteReader())
        Command02.Dispose()


        DataGrid2.InitializeLifetimeService()
        Dim bs = New BindingSource(dt, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header gets an auto-filter header cell that wraps the existing one.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        ' Editing is turned off only after binding and header setup are done.
        DataGrid2.ReadOnly = True
        ' Widths are set by position and follow the select order: Category, BItem, contoreport,
        ' NomeConto, CDirettoA.
        DataGrid2.Columns(0).Width = 50
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(3).Width = 150
        DataGrid2.Columns(4).Width = 50

        ' Columns from Quant onward are numeric and right-aligned, with two decimals and grouping,
        ' e.g. 1234.5 is shown as 1,234.50 under the current culture's separators.
        For i = 5 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 60
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        Exit Sub
' The message is shown and the failing query is saved through SalvaInTxtComando; Resume Next then
' continues with the remaining setup.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(StringaExportDataGrid2)
        Resume Next

    End Sub

    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles Command4.Click

        ' Close_rrcd runs before the staging table for this machine is dropped.
        Close_rrcd()
        cn.Execute("DROP TABLE [tempAics" & NomePc & "] ")

        Me.Close()
    End Sub

    ''' <summary>
    ''' Errors from Back_Form are ignored so closing always completes.
    ''' </summary>
    Private Sub ImportAics_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub NrRes_Enter(sender As Object, e As EventArgs) Handles NrRes.Enter

        ' An empty box is filled with F_NrRes for the held project; either way the whole text is
        ' selected so typing replaces it.
        If IsNt(NrRes.Text) And Not IsNt(C_Progetto) Then
            Dim wN As Integer = F_NrRes(C_Progetto)
            NrRes.Text = wN
        End If
        With NrRes
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Stores the typed count in progetti.idConto1 of the held project. It stops early when there
    ''' is no project, the box is empty, or the text is not numeric.
    ''' </summary>
    Private Sub NrRes_Leave(sender As Object, e As EventArgs) Handles NrRes.Leave
        Dim nn As Integer
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(NrRes.Text) Then Exit Sub
        If Not IsNumeric(NrRes.Text) Then Exit Sub
        ' Converting to Integer rounds, e.g. "3.6" becomes 4.
        nn = NrRes.Text
        If IsNt(nn) Then Exit Sub
        sql = "SELECT idConto1 from progetti where id=" & C_Progetto
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            rrcd1.Fields("idConto1").Value = nn
        End If
        rrcd1.Update()
        rrcd1.Close()
    End Sub

    ''' <summary>
    ''' Sets captions by Id_LinguaClient; any other code, empty included, falls back to the Italian
    ''' captions.
    ''' </summary>
    Private Sub TraduciFormImportAics()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "Budget"
                Label1.Text = "Nr. Expected results"
                Label21.Text = "Import Budget from Excel file"
                Label22.Text = "Project"
            Case "ES"
                Command2.Text = "Presupuesto"
                Label1.Text = "Nº. Resultados esperados"
                Label21.Text = "Importación Presupuesto de Excel"
                Label22.Text = "Proyecto"
            Case "PO"
                Command2.Text = "Orçamento"
                Label1.Text = "Nro. Resultados previstos"
                Label21.Text = "Importação Orçamento de Excel"
                Label22.Text = "Projeto"
            Case "FR"
                Command2.Text = "Budget"
                Label1.Text = "N° Résultats attendus"
                Label21.Text = "Importer budget du fichier Excel"
                Label22.Text = "Projet"
            Case Else
                Command2.Text = "Budget"
                Label1.Text = "Nr. Risultati Attesi"
                Label21.Text = "Importa Budget da file Excel"
                Label22.Text = "Progetto"
        End Select


    End Sub
End Class
