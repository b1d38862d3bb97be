' Lists the geographic areas with their principal branch, lets the user pick one, and starts
' building an area database by handing control to the "creadblocale" form. On load, Ridimensiona
' fills the grid through SqlClient. A grid click stores the chosen area and its principal branch
' in shared globals (Id_Area, IdSedeAreaGeo, Id_sede) and fills the text boxes. Command1 needs
' those values and a send date: it sets area export mode, ensures the counter table exists, stamps
' the send date, then loads the next form and hides this one. Check2 writes the current branch's
' flag through ADODB using the shared connection cn.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

Friend Class CreadblocaleArea
	Inherits System.Windows.Forms.Form
	
	Private Posizione As Double
	''' <summary>
	''' Holds the text of the grid query, copied in Ridimensiona.
	''' </summary>
	Private StringaExportXls As String

    Dim Command As SqlCommand

    ''' <summary>
    ''' First visible row and current row index saved by the last grid click, so Ridimensiona can
    ''' restore the scroll position and selection.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    ''' <summary>
    ''' Upserts the ElencoSediBilanci row for the current branch and stores the checkbox state (0
    ''' unchecked, 1 checked, 2 indeterminate) in its flag field; nothing happens when no branch is
    ''' set.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        Dim strSql As String

        If IsNt(VariabiliComuni.Id_sede) = True Then Exit Sub

        strSql = "select * from ElencoSediBilanci"
        strSql = strSql & " where"
        strSql = strSql & " id=" & VariabiliComuni.Id_sede
        Dim rs As New ADODB.Recordset
        ' A keyset cursor with pessimistic locking lets the same recordset both add a missing row
        ' and update an existing one.
        rs.Open(strSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("id").Value = VariabiliComuni.Id_sede
        End If
        rs.Fields("flag").Value = Check2.CheckState
        rs.Update()

        rs.Close()
        rs = Nothing
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(VariabiliComuni.Id_Area) = True Then Exit Sub

        ' Looks up the principal branch again from the area id rather than reusing the grid value,
        ' and stops if none is loaded.
        VariabiliComuni.IdSedeAreaGeo = F_IdSedeAreaGeo(Id_Area)
        If IsNt(VariabiliComuni.IdSedeAreaGeo) = True Then
            MsgBox("Non è stata caricata la sede principale dell'area geografica. " & vbNewLine & "Non è possibile continuare!!!")
            Exit Sub
        End If

        If IsNt(DataInvio.Text) = True Then
            DataInvio.Focus()
            Exit Sub
        End If

        ' Only the area flag is set, so the next form runs in area export mode.
        ExportField = False
        ExportBranch = False
        ExportArea = True
        ExportCountry = False

        VariabiliComuni.CondividiSedi = True
        ' The area description shown in Città becomes Stato_Db.
        Stato_Db = Città.Text
        lblStep3.Text = "Predisposizione dati...."
        lblStep3.Refresh()

        ' The counter table and stored indices are prepared before the send date is stamped.
        AggiornaIndiceTabelle()

        Dim Data As String

        ' Today is turned into a string in the current culture's short date form; StringaData then
        ' formats it for the SQL text.
        Data = Today

        sql = "update"
        sql = sql & vbNewLine & " AreeGeograficheSede "
        sql = sql & vbNewLine & " set DataInvio =" & StringaData(Data)
        sql = sql & vbNewLine & " where idareageo = " & Id_Area
        cn.Execute(VariabiliComuni.sql)

        Syvabex.EliminoPd = False

        CondividiSedi = True
        ' This form is hidden, not closed, so FormClosed and Back_Form do not run at this point.
        Syvabex.TreatForms.LoadForm("creadblocale", True)
        Me.Hide()

        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Errors are ignored, so when tabellecontatori already exists the failed CREATE TABLE is
    ''' skipped and F_MemorizzaIndici still runs.
    ''' </summary>
    Private Sub AggiornaIndiceTabelle()

        On Error Resume Next
        sql = "CREATE TABLE [tabellecontatori] ("
        sql = sql & vbNewLine & " [Id] int  NOT NULL identity(1,1), " & vbNewLine
        sql = sql & vbNewLine & " [Nomi] nvarchar (255) NULL, " & vbNewLine
        sql = sql & vbNewLine & " [NomeAutonumber] nvarchar (50) NULL, " & vbNewLine
        sql = sql & vbNewLine & " [NumeroContatore] int NULL, " & vbNewLine
        sql = sql & vbNewLine & " [Pkey] nvarchar (50) NULL, " & vbNewLine
        sql = sql & vbNewLine & " [NomeSedeLocale] nvarchar (50) NULL" & vbNewLine
        sql = sql & vbNewLine & ") "

        With cn
            .Execute(VariabiliComuni.sql)
        End With

        F_MemorizzaIndici()

        Exit Sub
        Resume Next
    End Sub


    ''' <summary>
    ''' Gives the same missing-principal-branch warning as soon as the button gets focus, before it
    ''' is clicked.
    ''' </summary>
    Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter

        If IsNt(Id_Area) = True Then Exit Sub

        VariabiliComuni.IdSedeAreaGeo = F_IdSedeAreaGeo(Id_Area)
        If IsNt(VariabiliComuni.IdSedeAreaGeo) = True Then
            MsgBox("Non è stata caricata la sede principale dell'area geografica. " & vbNewLine & "Non è possibile continuare!!!")
            Exit Sub
        Else

        End If

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub CreadblocaleArea_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormCreadblocaleArea()

        On Error Resume Next
        ' Clears I_NonExportBuste each time the form loads.
        I_NonExportBuste = False

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Loads the area list into the grid, sets it up and restores the last selection.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        VariabiliComuni.sql = "SELECT     "
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & "" _
                              & " C.IdAreaGeo, C.Descrizione, C.IdSedePrincipale, E.idDataInvio "
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & "" _
                              & " FROM  AreeGeografiche C INNER JOIN Elencosedi E ON E.Idsede=C.idsedeprincipale"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & "" _
                              & " GROUP BY C.IdAreaGeo, C.Descrizione, C.IdSedePrincipale, E.idDataInvio"
        Apri_Cs()

        Elenco = New DataTable

        Command = cs.CreateCommand
        Command.CommandText = VariabiliComuni.sql
        StringaExportXls = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim itemSource = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = itemSource
        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell, which lets the user
                ' filter by column.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(ModuliUniversali.cs, Command)
        ' Clears the selected area; a grid click sets it again.
        Id_Area = 0

        ' Columns follow the SELECT order, so only column 1 (Descrizione) stays visible;
        ' IdAreaGeo, IdSedePrincipale and idDataInvio are hidden but still read by the click
        ' handler.
        DataGrid1.Columns(0).Visible = False
        For i = 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(1).Width = 230

        ' Errors are ignored from here on, so an empty grid or a saved row index past the end does
        ' not stop loading.
        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        ' Example: after a click with row 10 at the top and row 14 current, the grid scrolls so
        ' row 10 is first and row 14 is selected.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Returns to the previous form through TreatForms.
    ''' </summary>
    Private Sub CreadblocaleArea_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Syvabex.TreatForms.Back_Form()
    End Sub

    Private Sub DataGrid1_Click(sender As Object, e As EventArgs) Handles DataGrid1.Click
        On Error Resume Next

        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

        On Error Resume Next

        ' Saves the scroll and row positions for Ridimensiona to restore.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim id As Integer = CInt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value)

        ' The area id is read by column name; column 0 holds the same IdAreaGeo value.
        Id_Area = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAreaGeo").Value)

        If IsNt(Id_Area) = True Then Exit Sub

        ' The principal branch is also set as the current branch, so Check2 then writes the flag
        ' for that branch.
        IdSedeAreaGeo = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Idsedeprincipale").Value)
        Id_sede = IdSedeAreaGeo

        On Error Resume Next

        Città.Text = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value)

        Idsede.Text = CStr(Id_Area)

        If IsNt(VariabiliComuni.IdSedeAreaGeo) = True Then
            MsgBox("Non è stata caricata la sede principale dell'area geografica. " & vbNewLine & "Non è possibile continuare!!!")
            Exit Sub
        Else

        End If

        ' Fills in a default send date from LaDataDef only when the field is empty, so a date the
        ' user typed is kept.
        If IsNt(DataInvio.Text) = True Then
            DataInvio.Text = CStr(LaDataDef())
        End If

    End Sub

    ''' <summary>
    ''' Sets label captions from Id_LinguaClient; any code not listed falls through to the Italian
    ''' texts.
    ''' </summary>
    Private Sub TraduciFormCreadblocaleArea()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "No."
                Label2.Text = "Area"
                Label21.Text = "Create Area database"
                Label6.Text = "Update date"
                Label8.Text = "Do not send any more financial statements"
                lblStep3.Text = "While waiting, choose coordination...."

            Case "ES"
                Label1.Text = "No."
                Label2.Text = "Área"
                Label21.Text = "Crear DataBase del área"
                Label6.Text = "Fecha de actualización"
                Label8.Text = "No enviar más estados financieros"
                lblStep3.Text = "Mientras esperas, elige la coordinación...."
            Case "PO"
                Label1.Text = "Não."
                Label2.Text = "Área"
                Label21.Text = "Criar DataBase de área"
                Label6.Text = "Data de atualização"
                Label8.Text = "Não envie mais demonstrações financeiras"
                lblStep3.Text = "Enquanto espera, escolha a coordenação...."
            Case "FR"
                Label1.Text = "Non."
                Label2.Text = "Zone"
                Label21.Text = "Créer une DataBase de zone"
                Label6.Text = "Date de Actualiser "
                Label8.Text = "Ne plus envoyer d’états financiers"
                lblStep3.Text = "En attendant, choisissez la coordination...."
            Case Else
                Label1.Text = "Nr."
                Label2.Text = "Area"
                Label21.Text = "Crea database Area"
                Label6.Text = "Data aggiornamento"
                Label8.Text = "Non inviare piu' i Bilanci"
                lblStep3.Text = "In attesa, scegli il coordinamento...."
        End Select

    End Sub

End Class
