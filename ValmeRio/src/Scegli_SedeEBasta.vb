' A form for choosing a branch (sede). On load, the combo box is filled and preset to the branch
' already held in F_sede, and committing a choice writes the new id back to F_sede. Command1 opens
' LocalStaffBasicTable and closes this form; if that form did not end up loaded, FormClosed calls
' Back_Form. Button5 exports to an Excel workbook: it writes the lookup lists to a "Filtri" sheet,
' writes the contact rows to "ExpForm" (filtered by F_sede when one is set) and saves. State is
' shared with other code through module-level variables such as F_sede, sql, MyXl, xlSheet and
' N_RigheRset.
Option Strict Off
Option Explicit On

Friend Class Scegli_SedeEBasta
	Inherits System.Windows.Forms.Form
    Dim valida As Boolean


    Private Sub DCSede_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        ' With no committed item, F_sede keeps its previous value.
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        F_sede = DCSede.SelectedValue
        ' Makes the visible text match the committed item's display text.
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        ' When the Avvio_Anagrafica form is loaded, focus goes to the export button; otherwise it
        ' goes to the button that opens the staff table.
        If IsLd("Avvio_Anagrafica") Then
            Button5.Focus()
        Else
            Command1.Focus()
        End If
    End Sub


	
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' Key codes 13 and 9 are Enter and Tab; focus moves on only once a branch is set.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(F_sede) Then
            Else
                Command1.Focus()
            End If

        End If
    End Sub
	
	
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' With no branch chosen, the click does nothing.
        If IsNt(F_sede) Then
            Exit Sub
        End If

        Me.Cursor = Cursors.AppStarting
        LoadForm("LocalStaffBasicTable", True)
        ' Closing fires FormClosed, and by then LocalStaffBasicTable is loaded, so Back_Form is
        ' skipped.
        Close()
        Me.Cursor = Cursors.Default
    End Sub
	
    Private Sub Scegli_SedeEBasta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_SedeEBasta()
        ' From here on, errors in the query and lookup steps are silently passed over.
        On Error Resume Next

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        CaricaCBSedi(DCSede)
        ' Preselects the city of the current F_sede by looking up idsede in elencosedi.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", F_sede)
    End Sub

    Private Sub Scegli_SedeEBasta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Returns to the previous form only when this form closed without opening the staff table.
        If IsLd("LocalStaffBasicTable") Then
        Else
            Back_Form()
        End If
    End Sub


    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click

        'apro file excel di destinazione
        GetExcel(NomeFolderTemp & "\ExpContatti.xlsx")
        MyXl.Application.Visible = True

        ' The LEFT JOIN keeps states that have no branch, giving them an empty city column.
        FocusSheet("Filtri")

        sql = "SELECT "
        sql &= vbCrLf & " stati.DescStato"
        sql &= vbCrLf & " , stati.IdNazionaleStato"
        sql &= vbCrLf & " , E.Città"
        sql &= vbCrLf & " FROM         stati "
        sql &= vbCrLf & " LEFT JOIN    elencosedi E ON  stati.IdStato = E.IdStato "
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " stati.DescStato"
        sql &= vbCrLf & " , stati.IdNazionaleStato"
        sql &= vbCrLf & " , E.Città"

        ExportRsetInXls("A2", sql)

        sql = "SELECT "
        sql &= vbCrLf & " tipoanagrafica.TipoAnagrafe"
        sql &= vbCrLf & "FROM   tipoanagrafica"
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " tipoanagrafica.TipoAnagrafe"
        ExportRsetInXls("D2", sql)

        FocusSheet("ExpForm")

        MyXl.Application.Cells(1, 1).Font.Bold = True

        sql = " SELECT"
        sql &= vbCrLf & "       stati.DescStato"
        sql &= vbCrLf & "       , stati.IdNazionaleStato"
        ' The empty literal yields a blank third column, so TipoAnagrafe lands in the fourth
        ' column.
        sql &= vbCrLf & "       , ''"
        sql &= vbCrLf & "       , tipoanagrafica.TipoAnagrafe"
        sql &= vbCrLf & "       , E.Città"
        ' Chiuso = 1 exports as Y; any other value, including NULL, exports as blank.
        sql &= vbCrLf & "       , CASE WHEN C.Chiuso = 1 THEN 'Y' ELSE '' END AS Chiuso "
        sql &= vbCrLf & "       , C.Badge"
        sql &= vbCrLf & "       , C.NomeSocietà"
        sql &= vbCrLf & "       , C.Indirizzo"
        sql &= vbCrLf & "       , C.CAP"
        sql &= vbCrLf & "       , C.Città"
        sql &= vbCrLf & "       , C.StatoOProvincia"
        sql &= vbCrLf & "       , C.TelefonoUfficio"
        sql &= vbCrLf & "       , C.IndirizzoPostaElettronica"
        sql &= vbCrLf & "       , C.Codicefiscale"
        sql &= vbCrLf & "       , C.ID_Card"
        sql &= vbCrLf & "       , C.Sesso"
        sql &= vbCrLf & "       , C.Natoa"
        sql &= vbCrLf & "       , C.ProvinciaNascita"
        sql &= vbCrLf & "       , C.Il"
        sql &= vbCrLf & "       , C.Banca"
        sql &= vbCrLf & "       , C.Intestatario"
        sql &= vbCrLf & "       , C.CCORRENTE"
        sql &= vbCrLf & "       , C.Iban"
        sql &= vbCrLf & "       , C.Bic"
        sql &= vbCrLf & " FROM         contatti C "
        ' These inner joins drop any contact without a matching state, type or branch.
        sql &= vbCrLf & "              INNER JOIN         stati ON C.IdStato = stati.IdStato "
        sql &= vbCrLf & "              INNER JOIN         tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
        sql &= vbCrLf & "              INNER JOIN         Elencosedi E ON C.Idsede = E.IdSede"
        ' With no branch set, contacts of all branches are exported; otherwise F_sede is
        ' concatenated into the WHERE clause.
        If IsNt(F_sede) Then
        Else
            sql &= vbCrLf & " WHERE    C.idsede =" & F_sede
        End If
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & "  C.NomeSocietà"
        sql &= vbCrLf & " , C.Badge"
        sql &= vbCrLf & " , stati.DescStato"
        sql &= vbCrLf & " , stati.IdNazionaleStato"
        sql &= vbCrLf & " , C.Città"

        ExportRsetInXls("A2", sql)

        ' Adds 4 to the exported row count; for example, 10 rows give "A2:P14".
        Stringa = "A2:P" & N_RigheRset + 4

        xlSheet.Cells.Select()
        ' A large width and height are set first, then AutoFit shrinks every column and row to its
        ' content.
        xlSheet.Cells.ColumnWidth = 100.4
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()

        SalvaXls("ElencoContatti")


    End Sub


    Private Sub TraduciFormScegli_SedeEBasta()
        On Error Resume Next
        ' Any language code not listed, including an empty one, falls through to the Italian
        ' captions.
        Select Case Id_LinguaClient
            Case "EN"
                Button5.Text = "Export Names"
                Label1.text = "Branch"
                Label21.text = "Select Branch"

            Case "ES"
                Button5.Text = "Exportar nombres"
                Label1.text = "Rama"
                Label21.text = "Seleccione Rama"
            Case "PO"
                Button5.Text = "Exportar nomes"
                Label1.text = "Filial"
                Label21.text = "Escolha Filial"

            Case "FR"
                Button5.Text = "Exporter les noms"
                Label1.text = "Branche"
                Label21.text = "Choix Branche"
            Case Else
                Button5.Text = "Esporta Contatti"
                Label1.text = "Sede"
                Label21.text = "Scelta sede"
        End Select
    End Sub
End Class
